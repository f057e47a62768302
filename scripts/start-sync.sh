#!/usr/bin/env bash
# Runs one backup task the way a scheduler starts it: bash scripts/start-sync.sh TASKNAME
# Builds first if needed, starts the Google Drive stand-in on 127.0.0.1:8732 for the run (store in
# bin/GoogleDriveStore) unless one is already listening there, and gives the program a display
# from Xvfb when there is none. The run's log is under bin/Log.
set -euo pipefail
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
[ -f bin/BackupSync.exe ] || dotnet build AutoBackup.sln -nologo -v quiet
listening() { (exec 3<>/dev/tcp/127.0.0.1/"$1") 2>/dev/null; }
if ! listening 8732; then
  mono bin/GoogleDriveStandIn.exe bin/GoogleDriveStore >/dev/null 2>&1 &
  drive=$!
  trap 'kill "$drive" 2>/dev/null || true' EXIT
  for _ in $(seq 50); do listening 8732 && break; sleep 0.2; done
fi
run=(mono bin/BackupSync.exe "$@")
[ -n "${DISPLAY:-}" ] || run=(xvfb-run -a "${run[@]}")
"${run[@]}"
