#!/usr/bin/env bash
# Builds the library, its stand-ins and its tests, and runs the tests under Mono and Xvfb.
# Installs what a new machine lacks. The last line it prints is "N passed, N failed".
set -euo pipefail
cd "$(dirname "$0")"

need=()
command -v mono >/dev/null || need+=(mono-devel)
dpkg -s libmono-system-windows-forms4.0-cil >/dev/null 2>&1 || need+=(libmono-system-windows-forms4.0-cil)
command -v xvfb-run >/dev/null || need+=(xvfb)
command -v xauth >/dev/null || need+=(xauth)
command -v pdftotext >/dev/null || need+=(poppler-utils)
[ -e /usr/share/fonts/truetype/dejavu/DejaVuSans.ttf ] || need+=(fonts-dejavu-core)
if ((${#need[@]})); then
  apt-get update -qq >/dev/null
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${need[@]}" >/dev/null
fi

dotnet build ElleVelObredex.slnx -nologo -v q -clp:ErrorsOnly

# The SQL Server stand-in, on a fresh data folder, for the length of the run.
source stubs/SqlServer/start.sh
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
runner="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
mkdir -p .out
export MONO_IOMAP=all
rm -f .out/tests.xml
# The runner writes its results just before it exits; should Mono hang at shutdown after that, the
# run is ended and the results decide.
setsid xvfb-run -a -n "${OBREDEX_XVFB:-99}" mono "$runner" tests/bin/Debug/net48/ElleVelObredex.Tests.dll -noshadow -xml .out/tests.xml "$@" &
runner_pid=$!
while kill -0 "$runner_pid" 2>/dev/null; do
  if [ -s .out/tests.xml ]; then
    for _ in $(seq 30); do kill -0 "$runner_pid" 2>/dev/null || break; sleep 1; done
    kill -- -"$runner_pid" 2>/dev/null || true
    break
  fi
  sleep 1
done
wait "$runner_pid" 2>/dev/null || true
python3 - <<'PY'
import sys, xml.etree.ElementTree as ET
a = ET.parse('.out/tests.xml').getroot().find('assembly')
failed = int(a.get('failed')) + int(a.get('errors', '0'))
print(f"{a.get('passed')} passed, {failed} failed")
sys.exit(1 if failed or int(a.get('total')) == 0 else 0)
PY
