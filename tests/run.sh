#!/usr/bin/env bash
# Builds everything and runs the tests under Mono (in Xvfb when no DISPLAY is set). The tests start
# the stand-ins themselves; the process gets the command line that the host gives the program.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build KinderConnect.slnx -nologo -v q
stubs/KinderConnectService/make-cert.sh > /tmp/kc-make-cert.log 2>&1 || { cat /tmp/kc-make-cert.log; exit 1; }
export MONO_IOMAP=all PATH="$PWD/stubs/Notepad:$PATH"
run=(mono tests/KinderConnect.Tests/bin/Debug/net48/KinderConnect.Tests.exe
  "Data Source=127.0.0.1,14339;Initial Catalog=Zalnevel;User ID=kc;Password=kc;Connect Timeout=5" 1 10)
if [ -z "${DISPLAY:-}" ]; then xvfb-run -a -s "-screen 0 1280x1024x24" "${run[@]}"; else "${run[@]}"; fi
