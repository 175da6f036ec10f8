#!/usr/bin/env bash
# Starts the mail service replacement on a copy of its sample data, then the host example with the
# sample addresses (under Xvfb where there is no display); the server stops with the example.
set -eu
cd "$(dirname "$0")/../.."
port=${PORT:-1023}
dotnet build Backend.sln -v q -nologo >/dev/null
data=$(mktemp /tmp/alnedex-data.XXXXXX)
cp stubs/AlnedexServer/sample-data.txt "$data"
mono stubs/AlnedexServer/bin/Debug/net48/AlnedexServer.exe --data "$data" --port "$port" --delay 300 &
server=$!
trap 'kill $server' EXIT
sleep 1
display=""
[ -n "${DISPLAY:-}" ] || display="xvfb-run -a"
MONO_IOMAP=all $display mono stubs/CobraHost/bin/Debug/net48/CobraHost.exe --addresses stubs/CobraHost/sample-addresses.txt --server 127.0.0.1 --port "$port"
