#!/usr/bin/env bash
# The example: builds SysaRex and the stand-ins, serves the example update site on 127.0.0.1:8765 with
# Python's http.server, lays out a fresh app folder with the build and the older UpFileList.xml
# (example/UpFileList.xml), and starts SysaRex there with the arguments given (none: automatic mode).
set -eu
here=$(cd "$(dirname "$0")" && pwd)
bash "$here/setup.sh"
dotnet build -v q -nologo "$here/../src" > /dev/null
app=$(mktemp -d)
mkdir "$app/tmp"
cp "$here/../src/bin/Debug/net48/"* "$here/example/UpFileList.xml" "$app/"
python3 -m http.server 8765 --bind 127.0.0.1 --directory "$here/bin/site" > /dev/null 2>&1 &
server=$!
trap 'kill $server' EXIT
echo "app folder: $app"
cd "$app"
PATH="$here/bin/path:$PATH" Temp="$app/tmp" MONO_IOMAP=all mono SysaRex.exe "$@"
