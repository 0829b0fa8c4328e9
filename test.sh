#!/usr/bin/env bash
# Builds both programs, the stand-ins and the tests, then runs the tests under Mono on $DISPLAY
# (the board tests open the stand-in's pty through libptyshim.so, paths with "\" need MONO_IOMAP).
# openbox runs for the whole run (it ends at once where a window manager runs already): start.sh's
# programs need one, and it keeps a client on the display, as a bare X server resets when its last
# client leaves and drops the connections being made then. The run fails when the runner ends
# without its results (the program's End ends it with 0) or takes over 20 minutes.
set -e
here=$(cd "$(dirname "$0")" && pwd)
for project in tests/VELNEZA.Tests/VELNEZA.Tests.vbproj tests/CreateExcelFile.Tests/CreateExcelFile.Tests.csproj; do
    dotnet build "$here/$project" -nologo -v q
done
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
results=$(mktemp -d)
openbox 2>/dev/null & wm=$!
trap 'kill $wm 2>/dev/null; rm -rf "$results"' EXIT
sleep 1
cd "$here/tests/VELNEZA.Tests/bin/Debug/net48"
# timeout leads a process group: what the runner leaves behind ends with it at the exit.
LD_PRELOAD=$PWD/libptyshim.so MONO_IOMAP=all timeout 1200 mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    VELNEZA.Tests.dll "$here/tests/CreateExcelFile.Tests/bin/Debug/net48/CreateExcelFile.Tests.dll" -parallel none -noshadow \
    -xml "$results/results.xml" "$@" &
runner=$!
trap 'kill -- -$runner $wm 2>/dev/null; rm -rf "$results"' EXIT
status=0
wait $runner || status=$?
if [ ! -s "$results/results.xml" ]; then
    echo "The test runner ended without its results: tests unrun." >&2
    exit 1
fi
grep -o '<assembly [^>]*>' "$results/results.xml" | sed 's/.* passed="\([0-9]*\)" failed="\([0-9]*\)".*/\1 \2/' |
    awk '{ passed += $1; failed += $2 } END { print passed " passed, " failed " failed" }'
exit $status
