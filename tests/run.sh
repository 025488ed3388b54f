#!/usr/bin/env bash
# Builds every part and runs every test project under Mono inside Xvfb.
# Prints "N passed, N failed" last and exits non-zero on any failure.
set -u
cd "$(dirname "$0")/.."
dotnet build Galleria.slnx -nologo -v q || exit 1
runner=$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48)
# Galleria looks for its files beside the program, so the runner runs from the test's own folder.
mkdir -p "$HOME/Pictures"
# A printer for printing and its preview: CUPS with a PDF queue (cups-pdf) as the default.
(pgrep -x cupsd || cupsd) >/dev/null 2>&1 || true
for i in 1 2 3 4 5 6 7 8 9 10; do lpstat -r 2>/dev/null | grep -q "scheduler is running" && break; sleep 1; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd
lpoptions -d PDF >/dev/null
# A local FTP server for the publishing tests.
export FTP_TEST_ROOT=$(mktemp -d)
port=$(/usr/bin/python3 -c 'import socket; s=socket.socket(); s.bind(("127.0.0.1", 0)); print(s.getsockname()[1])')
export FTP_TEST_HOST=127.0.0.1:$port
/usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p "$port" -w -d "$FTP_TEST_ROOT" -u galleria -P secret >/dev/null 2>&1 &
ftp=$!
# The tests keep their settings and licences in a registry of their own, never the machine's.
export MONO_REGISTRY_PATH=$(mktemp -d)
trap 'kill $ftp; rm -rf "$FTP_TEST_ROOT" "$MONO_REGISTRY_PATH"' EXIT
total=0; failed=0; status=0
for dll in tests/*/bin/Debug/net48/*Tests.dll; do
  cp "$runner"/xunit.* "$(dirname "$dll")/"
  out=$(cd "$(dirname "$dll")" && MONO_IOMAP=all timeout 1200 xvfb-run -a -s "-screen 0 1024x768x24" \
        mono xunit.console.exe "$(basename "$dll")" -parallel none -noappdomain 2>&1)
  rc=$?
  echo "$out"
  line=$(echo "$out" | grep -E "Total: [0-9]+" | tail -1)
  [ -n "$line" ] || { status=1; echo "no summary from $dll"; continue; }
  t=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/')
  f=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
  e=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
  total=$((total + t)); failed=$((failed + f + e))
  [ "$rc" -eq 0 ] || status=1
done
[ "$failed" -eq 0 ] || status=1
echo "$((total - failed)) passed, $failed failed"
exit $status
