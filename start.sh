#!/usr/bin/env bash
# Builds the program and the module stand-in, starts the stand-in (SVR, or ACS when asked) at
# 127.0.0.5 in the background, runs the program, and ends the stand-in when the program exits.
set -e
cd "$(dirname "$0")"
dotnet build -v q -nologo stubs/ModuleStandIn/ModuleStandIn.vbproj
dotnet build -v q -nologo src/NetworkConfig.vbproj
mono stubs/ModuleStandIn/bin/Debug/net48/ModuleStandIn.exe "${1:-SVR}" 127.0.0.5 &
trap 'kill $!' EXIT
mono src/bin/Debug/net48/NetworkConfig.exe
