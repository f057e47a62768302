#!/usr/bin/env bash
# Starts BackupUtility.exe (needs a display: DISPLAY set, e.g. from Xvfb) with the licence-server
# stand-in on 127.0.0.1:8731 running beside it, and stops the stand-in when the program ends.
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
[ -f bin/BackupUtility.exe ] && [ -f bin/LicenceServer.exe ] || dotnet build AutoBackup.sln -nologo -v quiet
mono bin/LicenceServer.exe >/dev/null &
licence=$!
trap 'kill $licence 2>/dev/null || true' EXIT
mono bin/BackupUtility.exe "$@"
