#!/bin/sh
# Starts the quick support starter against the console stand-in (stubs/console), which serves the
# desktop stand-in (stubs/desktop) as the setup. Usage: stubs/start.sh -id:1 [-language:vi|en] [-nomutex]
cd "$(dirname "$0")/.." || exit 1
dotnet build -nologo -v q src/App.vbproj >/dev/null && dotnet build -nologo -v q stubs/console/ConsoleServer.vbproj >/dev/null || exit 1
# Windows always has this key, which the program reads; Mono keeps HKLM in MONO_REGISTRY_PATH or /etc/mono/registry.
mkdir -p "${MONO_REGISTRY_PATH:-/etc/mono/registry}/LocalMachine/software/microsoft/windows/currentversion/uninstall"
port=${CONSOLE_PORT:-8790}
mono stubs/console/bin/Debug/net48/ConsoleServer.exe "$port" &
server=$!
sleep 1
MONO_IOMAP=all QUICKSUPPORT_CONSOLE_URL="http://127.0.0.1:$port" mono src/bin/Debug/net48/App.exe "$@"
status=$?
kill $server
exit $status
