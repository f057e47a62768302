#!/usr/bin/env bash
# Builds every part and runs all tests under Mono, with what the tests need started on this
# machine (a display from Xvfb; the servers on 127.0.0.1) and stopped again at the end.
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
pids=()
cleanup() { for p in "${pids[@]}"; do kill "$p" 2>/dev/null || true; done; }
trap cleanup EXIT

dotnet build AutoBackup.sln -nologo -v quiet
# Licence-server stand-in (issue 5) on 127.0.0.1:8731; it always refuses.
mono bin/LicenceServer.exe >/dev/null & pids+=($!)
# xvfb-run -a gives the tests a display of their own on a free server number.
xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test tests/AutoBackup.Tests/AutoBackup.Tests.vbproj --no-build -nologo
