#!/usr/bin/env bash
# Builds the whole suite into out/ and runs the tests with xunit's console runner under Mono and Xvfb.
set -uo pipefail
cd "$(dirname "$0")"
dotnet build ARKSP.slnx -nologo -v q -clp:ErrorsOnly || exit 1
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
cd out
# Mono's graphics library now and then crashes or hangs a run before it ends: such a run leaves no
# results file and is run again, up to three runs in all. A whole run takes about a minute, so one
# that lasts five is hung; the crash report leaves out gdb's backtrace, whose attach can hang too.
for try in 1 2 3; do
  rm -f ../TestResults.xml
  FONTCONFIG_FILE=$PWD/../fonts.conf MONO_IOMAP=all MONO_DEBUG=no-gdb-backtrace xvfb-run -a -s "-screen 0 1280x1024x24" timeout -k 10 300 mono "$runner" Tests.dll -noshadow -parallel none -xml ../TestResults.xml | tee ../TestResults.txt
  rc=${PIPESTATUS[0]}
  [ -f ../TestResults.xml ] && break
done
python3 - <<'PY'
import xml.etree.ElementTree as E
a = E.parse('../TestResults.xml').getroot().find('assembly')
print(f"{int(a.get('passed'))} passed, {int(a.get('failed')) + int(a.get('errors', 0))} failed")
PY
exit $rc
