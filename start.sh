#!/bin/bash
# Starts the desktop program (003) the way a user meets it here: builds the program and the data
# stand-in, starts the stand-in (stubs/zalvilixdata) with a copy of its sample data on
# 127.0.0.1:8731, runs the program under Mono and Xvfb, and stops the stand-in when the program
# ends. XVFB_SCREEN sets the virtual screen (default 1600x1200, wider than the widest form, Period
# Processing), e.g. XVFB_SCREEN="-screen 0 1920x1200x24".
set -e
cd "$(dirname "$0")"
dotnet build stubs/zalvilixdata/zalvilixdata.vbproj -v q -nologo
dotnet build 003_eFDesktop/src/eFDesktop.vbproj -v q -nologo

data=$(mktemp --suffix=.xml)
cp stubs/zalvilixdata/sample.xml "$data"
mono stubs/zalvilixdata/bin/Debug/net48/zalvilixdata.exe "$data" &
standin=$!
trap 'kill $standin 2>/dev/null; wait $standin 2>/dev/null || true; rm -f "$data"' EXIT
for i in $(seq 100); do
    kill -0 $standin 2>/dev/null || { echo "The data stand-in did not start." >&2; exit 1; }
    (exec 3<>/dev/tcp/127.0.0.1/8731) 2>/dev/null && break
    sleep 0.2
done

MONO_IOMAP=all xvfb-run -a -s "${XVFB_SCREEN:--screen 0 1600x1200x24}" mono 003_eFDesktop/src/bin/Debug/net48/eFDesktop.exe
