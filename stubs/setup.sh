#!/usr/bin/env bash
# Builds the stand-ins and lays them out under stubs/bin/ (ignored by git):
# - bin/path: a folder for PATH where Shell finds "C:\Program Files\WinRar\Winrar.exe": the WinRAR
#   stand-in, made a native program with mkbundle so that its process is named Winrar;
# - bin/site: the example update site, its UpFileList.xml and App.rar, the package (example/App with the
#   SysaRexDemoApp stand-in) packed by bsdtar as ZIP, which WinRAR reads as well.
set -eu
cd "$(dirname "$0")"
dotnet build -v q -nologo -o bin/winrar WinRar/Winrar.vbproj > /dev/null
dotnet build -v q -nologo -o bin/demoapp DemoApp/SysaRexDemoApp.vbproj > /dev/null
winrar='bin/path/C:/Program Files/WinRar/Winrar.exe'
mkdir -p "$(dirname "$winrar")"
mkbundle --simple --machine-config /etc/mono/4.5/machine.config --config /etc/mono/config -o "$winrar" bin/winrar/Winrar.exe > /dev/null
ln -sf "C:/Program Files/WinRar/Winrar.exe" 'bin/path/C:\Program Files\WinRar\Winrar.exe'
rm -rf bin/package bin/site && mkdir -p bin/package bin/site
cp -r example/App bin/package/ && cp bin/demoapp/SysaRexDemoApp.exe bin/package/App/
cp example/site/UpFileList.xml bin/site/
bsdtar -cf bin/site/App.rar --format zip -C bin/package App
