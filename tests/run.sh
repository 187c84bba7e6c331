#!/usr/bin/env bash
# Installs what is missing (Mono with Windows Forms, Xvfb), builds the library, App and the
# tests, and runs the tests in a virtual display.
set -euo pipefail
cd "$(dirname "$0")/.."

if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v xauth >/dev/null \
    || [ ! -e /usr/lib/mono/4.5/System.Windows.Forms.dll ]; then
    sudo=""
    [ "$(id -u)" -eq 0 ] || sudo=sudo
    $sudo apt-get update
    DEBIAN_FRONTEND=noninteractive $sudo apt-get install -y mono-runtime mono-devel libmono-system-windows-forms4.0-cil xvfb xauth
fi

dotnet build tests/DrareRenControls.Tests/DrareRenControls.Tests.vbproj
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
xvfb-run -a -s "-screen 0 1024x768x24" \
    mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    tests/DrareRenControls.Tests/bin/Debug/net48/DrareRenControls.Tests.dll -parallel none
