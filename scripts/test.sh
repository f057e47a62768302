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
# BackupSync's servers (issue 4): an FTP server from Debian's pyftpdlib on 2121 (user backup,
# password backup) and the Google Drive stand-in on 8732, each on a folder the tests look into.
export AUTOBACKUP_FTP_ROOT=$(mktemp -d) AUTOBACKUP_DRIVE_STORE=$(mktemp -d)
/usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 2121 -w -d "$AUTOBACKUP_FTP_ROOT" -u backup -P backup >/dev/null 2>&1 & pids+=($!)
mono bin/GoogleDriveStandIn.exe "$AUTOBACKUP_DRIVE_STORE" >/dev/null 2>&1 & pids+=($!)
for port in 2121 8732; do for _ in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.2; done; done
# xvfb-run -a gives the tests a display of their own on a free server number.
xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test tests/AutoBackup.Tests/AutoBackup.Tests.vbproj --no-build -nologo
