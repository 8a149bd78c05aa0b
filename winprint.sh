#!/bin/sh
# ./winprint.sh start  builds and starts WinPrint.
# ./winprint.sh test   builds WinPrint and its tests and runs the tests.
# Both first install what is missing from Debian's packages and make CUPS-PDF the default
# printer, and run on an Xvfb display of their own where DISPLAY is unset.
set -e
cd "$(dirname "$0")"
[ "$(id -u)" = 0 ] || sudo=sudo
missing=
for p in mono-runtime libmono-system-windows-forms4.0-cil libgdiplus libmono-system-runtime4.0-cil \
         xvfb xdotool cups printer-driver-cups-pdf poppler-utils; do
    dpkg-query -W -f '${Status}' $p 2>/dev/null | grep -q "ok installed" || missing="$missing $p"
done
if [ -n "$missing" ]; then
    $sudo apt-get update -q
    $sudo apt-get install -y -q $missing
fi
pgrep -x cupsd >/dev/null || $sudo cupsd
until lpstat -r | grep -q "is running"; do sleep 1; done
lpstat -p PDF >/dev/null 2>&1 || $sudo lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd
lpstat -d | grep -q ": PDF$" || $sudo lpadmin -d PDF

if [ -z "$DISPLAY" ]; then
    # Xvfb takes a free display and names it on the pipe once it is ready.
    pipe=$(mktemp -u)
    mkfifo "$pipe"
    Xvfb -displayfd 3 -screen 0 1280x800x24 3>"$pipe" >/dev/null 2>&1 &
    trap "kill $!" EXIT
    read n <"$pipe"
    rm "$pipe"
    export DISPLAY=:$n
    echo "DISPLAY=:$n"
fi
case "$1" in
start)
    dotnet build -v q --nologo src
    src/bin/Debug/net48/WinPrint src/bin/Debug/net48/WinPrint.exe ;;
test)
    dotnet build -v q --nologo tests
    mono ~/.nuget/packages/nunit.consolerunner/3.16.3/tools/nunit3-console.exe --noresult \
        tests/bin/Debug/net48/WinPrint.Tests.dll ;;
*)
    echo "usage: $0 start|test" >&2
    exit 2 ;;
esac
