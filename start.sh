#!/usr/bin/env bash
# Builds, starts the stand-ins (host database on 127.0.0.1:14330, web service on 127.0.0.1:443) and
# then the program as its host starts it, on the current DISPLAY. The stand-ins' data lives in
# run-data/ (made from the samples on the first start) and outlives each run.
set -euo pipefail
cd "$(dirname "$0")"
: "${DISPLAY:?set DISPLAY to an X display (for example Xvfb :99 and DISPLAY=:99)}"
dotnet build KinderConnect.slnx -nologo -v q
mkdir -p run-data
stubs/KinderConnectService/make-cert.sh > run-data/make-cert.log 2>&1 || { cat run-data/make-cert.log; exit 1; }
[ -f run-data/host-database.xml ] || cp stubs/HostDatabase/sample-data.xml run-data/host-database.xml
export MONO_IOMAP=all PATH="$PWD/stubs/Notepad:$PATH"
mono stubs/HostDatabase/bin/Debug/net48/HostDatabase.exe 14330 run-data/host-database.xml > run-data/host-database.log 2>&1 &
db=$!
mono stubs/KinderConnectService/bin/Debug/net48/KinderConnectService.exe 443 stubs/KinderConnectService/sample-service.json \
  stubs/KinderConnectService/cert/server.pfx run-data/attendance.jsonl > run-data/service.log 2>&1 &
service=$!
trap 'kill $db $service 2>/dev/null' EXIT
for _ in $(seq 100); do
  grep -q listening run-data/host-database.log && grep -q ready run-data/service.log && break
  sleep 0.2
done
mono src/bin/Debug/net48/KinderConnect.exe \
  "Data Source=127.0.0.1,14330;Initial Catalog=Zalnevel;User ID=kc;Password=kc;Connect Timeout=5" "${1:-1}" "${2:-10}"
