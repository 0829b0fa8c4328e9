#!/usr/bin/env bash
# Builds both programs, the stand-ins and the tests, then runs the tests under Mono on $DISPLAY
# (the board tests open the stand-in's pty through libptyshim.so, paths with "\" need MONO_IOMAP).
set -e
here=$(cd "$(dirname "$0")" && pwd)
for project in tests/VELNEZA.Tests/VELNEZA.Tests.vbproj tests/CreateExcelFile.Tests/CreateExcelFile.Tests.csproj; do
    dotnet build "$here/$project" -nologo -v q
done
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
cd "$here/tests/VELNEZA.Tests/bin/Debug/net48"
LD_PRELOAD=$PWD/libptyshim.so MONO_IOMAP=all mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    VELNEZA.Tests.dll "$here/tests/CreateExcelFile.Tests/bin/Debug/net48/CreateExcelFile.Tests.dll" -parallel none -noshadow "$@"
