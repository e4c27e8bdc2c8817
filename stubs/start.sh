#!/usr/bin/env bash
# Starts the login menu with its stand-ins: builds it, installs the CAM program's stand-in, starts
# the licence server's stand-in on 127.0.0.1:PORT (default 8080) and points the ApiUrl setting at it.
# Usage: bash stubs/start.sh [PORT]   (needs a display)
set -e
cd "$(dirname "$0")/.."
port=${1:-8080}
dotnet build -v q -nologo src
dotnet build -v q -nologo stubs/LicenceServer
install -D -m 755 stubs/cam-program /Mirozo_FAirCAM/FPC6.exe
config=src/bin/Debug/net48/FAirCamAuth.exe.config
sed -i "s#key=\"ApiUrl\" value=\"[^\"]*\"#key=\"ApiUrl\" value=\"http://127.0.0.1:$port/\"#" "$config"
mono stubs/LicenceServer/bin/Debug/net48/LicenceServer.exe "$port" &
trap 'kill $!' EXIT
mono src/bin/Debug/net48/FAirCamAuth.exe
