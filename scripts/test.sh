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
# Licence-server stand-in on 127.0.0.1:8731; it always refuses.
mono bin/LicenceServer.exe >/dev/null & pids+=($!)
# BackupSync's servers: an FTP server from Debian's pyftpdlib on 2121 (user backup,
# password backup) and the Google Drive stand-in on 8732, each on a folder the tests look into.
export AUTOBACKUP_FTP_ROOT=$(mktemp -d) AUTOBACKUP_DRIVE_STORE=$(mktemp -d)
/usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 2121 -w -d "$AUTOBACKUP_FTP_ROOT" -u backup -P backup >/dev/null 2>&1 & pids+=($!)
mono bin/GoogleDriveStandIn.exe "$AUTOBACKUP_DRIVE_STORE" >/dev/null 2>&1 & pids+=($!)
for port in 2121 8732; do for _ in $(seq 50); do (exec 3<>/dev/tcp/127.0.0.1/$port) 2>/dev/null && break; sleep 0.2; done; done

# The SMTP server (Debian's python3-aiosmtpd: each message it receives goes into the maildir
# beside the tests), the S3 stand-in (stubs/S3StandIn, keeping its buckets beside the tests) and
# OpenFile's opener (Debian's xdg-open, whose desktop entry copies each file it opens into "opened").
tests_bin=$PWD/tests/AutoBackup.Tests/bin
rm -rf "$tests_bin/maildir" "$tests_bin/s3data" "$tests_bin/opened"
/usr/bin/python3 -m aiosmtpd -n -l 127.0.0.1:2525 -c aiosmtpd.handlers.Mailbox "$tests_bin/maildir" & pids+=($!)
mono bin/S3StandIn.exe http://127.0.0.1:8733/ "$tests_bin/s3data" 2 >/dev/null & pids+=($!)
export XDG_CONFIG_HOME=$tests_bin/xdg XDG_DATA_HOME=$tests_bin/xdg
mkdir -p "$XDG_DATA_HOME/applications" "$tests_bin/opened"
printf '[Desktop Entry]\nType=Application\nName=Opened files\nExec=cp %%f %s/\n' "$tests_bin/opened" > "$XDG_DATA_HOME/applications/autobackup-opened.desktop"
xdg-mime default autobackup-opened.desktop application/zip text/plain
for port in 2525 8733; do
  for _ in $(seq 50); do (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && break; sleep 0.2; done
done
# xvfb-run -a gives the tests a display of their own on a free server number.
xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test tests/AutoBackup.Tests/AutoBackup.Tests.vbproj --no-build -nologo
