#!/bin/bash
# Builds FenraVik and starts it under Mono with the sample forms in place:
#   bash start.sh                          the starter (update check, then the edit password)
#   bash start.sh "/Edit,Formulář,DEMO.xml" and the other starts the README lists
# The forms go to /usr/share/FenraVik/FenraVik/forms, the data to $EkoSoftDir (default
# /tmp/fenravik-data, filled once), and the PDF reader setting points at the stand-in reader.
set -u
cd "$(dirname "$0")"
dotnet build FenraVik.sln -nologo -v q -clp:ErrorsOnly || exit 1
forms=/usr/share/FenraVik/FenraVik/forms
mkdir -p "$forms/VZOR"
cp -rn stubs/forms/* "$forms/"
cp -n stubs/VZOR/layout.xml "$forms/VZOR/VZOR.xml"
export EkoSoftDir=${EkoSoftDir:-/tmp/fenravik-data}
[ -d "$EkoSoftDir" ] || { mkdir -p "$EkoSoftDir" && cp stubs/data/* "$EkoSoftDir/"; }
app=src/bin/Debug/net48
sed -i "s|<value>AcroRd32.exe</value>|<value>$PWD/stubs/PdfReader/bin/Debug/net48/PdfReader.exe</value>|" "$app/FenraVik.exe.config"
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :99 -screen 0 1280x1024x24 >/dev/null 2>&1 &
  export DISPLAY=:99
  sleep 2
fi
cd "$app" && LANG=cs_CZ.UTF-8 MONO_IOMAP=all exec mono FenraVik.exe "$@"
