#!/bin/bash
# Builds FenraVik, its stand-ins and its tests, starts what the tests need when it is not running
# (Xvfb; the vendor stand-in on $FENRAVIK_VENDOR_ROOT, stopped again at the end) and runs every test
# under Mono. Ends with the line "N passed, N failed".
set -u
cd "$(dirname "$0")/.."
dotnet build FenraVik.sln -nologo -v q -clp:ErrorsOnly || exit 1

export LANG=cs_CZ.UTF-8 MONO_IOMAP=all
export FENRAVIK_VENDOR_ROOT=${FENRAVIK_VENDOR_ROOT:-/tmp/fenravik-vendor}
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  export DISPLAY=:99
  sleep 2
fi
/usr/bin/python3 stubs/vendor/server.py "$FENRAVIK_VENDOR_ROOT" > /tmp/fenravik-vendor.log 2>&1 &
vendor=$!
trap 'kill $vendor 2>/dev/null' EXIT
for _ in $(seq 50); do (echo > /dev/tcp/127.0.0.1/80) 2>/dev/null && break; sleep 0.2; done

cd tests/FenraVik.Tests/bin/Debug/net48
timeout 1500 mono xunit.console.exe FenraVik.Tests.dll -parallel none -noshadow 2>&1 | grep -v "Gtk-WARNING\|fallback 'C' locale" | tee /tmp/fenravik-tests.log
summary=$(grep -o "Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*" /tmp/fenravik-tests.log | tail -1)
total=$(echo "$summary" | sed 's/Total: \([0-9]*\).*/\1/')
errors=$(echo "$summary" | sed 's/.*Errors: \([0-9]*\).*/\1/')
failed=$(echo "$summary" | sed 's/.*Failed: \([0-9]*\)/\1/')
[ -n "$summary" ] || { echo "0 passed, 1 failed"; exit 1; }
echo "$((total - failed - errors)) passed, $((failed + errors)) failed"
[ "$failed" = 0 ] && [ "$errors" = 0 ]
