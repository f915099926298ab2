#!/bin/bash
# Builds and starts the stand-in (TwitterStub: Twitter API, bit.ly and is.gd) on 127.0.0.1:18765 in the
# background; its output goes to stubs/stub.log, its pid to stubs/stub.pid. Stop it with: kill $(cat stubs/stub.pid)
# Arguments: port, consumer key and secret (those of TwiSettings.xml), xAuth account and password, bit.ly login and API key.
set -e
cd "$(dirname "$0")"
dotnet build TwitterStub.vbproj -v q -nologo
[ -f stub.pid ] && kill "$(cat stub.pid)" 2>/dev/null || true
nohup mono bin/Debug/net48/TwitterStub.exe 18765 stubconsumerkey0001 stubconsumersecret0001xyz dream_test dream_pass dreambitly R_0123456789abcdef > stub.log 2>&1 &
echo $! > stub.pid
for i in $(seq 1 100); do
    (echo > /dev/tcp/127.0.0.1/18765) 2>/dev/null && exit 0
    sleep 0.2
done
echo "stand-in did not start" >&2
exit 1
