#!/usr/bin/env bash
# Tries VersionUpgrade as a user would, against the stand-ins in stubs/: builds App.exe, UpdateServer
# and two builds of TargetApp, lays out FOLDER/client (App.exe, TargetApp 1.0.0.0 as rallelix.exe,
# Config.ini) and FOLDER/release/rallelix (TargetApp 2.0.0.0 and data\notes.txt), starts the server
# on 127.0.0.1:PORT and runs the client from its folder. Usage: bash stubs/try.sh [FOLDER] [PORT]
set -euo pipefail
cd "$(dirname "$0")/.."
out=$(realpath -m "${1:-/tmp/versionupgrade-try}"); port=${2:-5511}
rm -rf "$out"; mkdir -p "$out/client" "$out/release/rallelix/data"
build() { dotnet build -nologo -v q "$@" >/dev/null; }
build src/App.vbproj -o "$out/bin/app"
build stubs/UpdateServer -o "$out/bin/server"
build stubs/TargetApp -o "$out/bin/old"
build stubs/TargetApp -p:FileVersion=2.0.0.0 -o "$out/bin/new"
cp "$out/bin/app/App.exe" "$out/client/"
cp "$out/bin/old/TargetApp.exe" "$out/client/rallelix.exe"
cp "$out/bin/new/TargetApp.exe" "$out/release/rallelix/rallelix.exe"
echo "a file in a sub-folder" > "$out/release/rallelix/data/notes.txt"
printf '[UPGRADE]\r\nUpfileName=rallelix\r\nRunfileName=rallelix.exe\r\nURL=127.0.0.1\r\nPORT=%s\r\n' "$port" > "$out/client/Config.ini"
mono "$out/bin/server/UpdateServer.exe" "$port" "$out/release" 2.0.0.0 > "$out/server.log" &
trap 'kill $! 2>/dev/null' EXIT
sleep 2
cd "$out/client"
if [ -n "${DISPLAY:-}" ]; then MONO_IOMAP=all mono App.exe; else MONO_IOMAP=all xvfb-run -a mono App.exe; fi
sleep 2
echo "== server received:"; cat "$out/server.log"
echo "== client folder:"; find . -type f | sort
echo "== started.log:"; cat started.log
