#!/usr/bin/env bash
# Builds the four programs and runs them under Mono the way a user runs them on Windows.
# run/ stands in for the Windows drive: run/C:/Program Files/MelriBex/AppExtension is the install
# folder and run/C:/users/<user>/AppData/Local/MelriBex the temp folder; run/home holds the registry.
#   ./run.sh test               build everything and run all the tests
#   ./run.sh install            lay out the install folder, then AppRegstn's install registration
#   ./run.sh start [folder]     AppExtsnStartUp <folder> (the install folder when none is given)
#   ./run.sh lookup             AppRegstn AppExtension0
#   ./run.sh uninstall [tool]   the uninstaller's window, or UninstallDev <tool>
set -eu
top=$(cd "$(dirname "$0")" && pwd)
R="${RUN:-$top/run}"
Inst='C:\Program Files\MelriBex\AppExtension'
App="$R/C:/Program Files/MelriBex/AppExtension"
[ -n "${DISPLAY:-}" ] || exec xvfb-run -a "$0" "$@"
export H="${H:-$HOME}"
export MONO_IOMAP=all HOME="$R/home" PATH="$R/System32:$PATH"
cd "$R" 2>/dev/null || true

run() { mono "$Inst\\$1" "${@:2}"; }
build() { HOME="$H" dotnet build "$top/AppExtension.slnx" -v q -nologo; }

case "${1:-}" in
test)
    # The tests get a run folder and a registry of their own.
    [ -n "${RUN:-}" ] || RUN=$(mktemp -d) exec "$top/run.sh" test
    "$top/run.sh" install
    cp -r "${NUGET_PACKAGES:-$H/.nuget/packages}/nunit.consolerunner/3.16.3/tools/." "$App/"
    ln -s "$App"/nunit.engine*.dll "$App"/testcentric*.dll "$R/"
    export RUN
    "$top/tests/run-tests.sh" ;;
install)
    build
    mkdir -p "$App/Docs" "$App/SGPSApps" "$R/C:/users/$(id -un)/AppData/Local/MelriBex" "$R/home"
    cd "$R"
    for p in AppReg AppExtensionDev AppExtsnStartUp UninstallDev; do cp "$top/$p/src/bin/Debug/"*.exe "$top/$p/src/bin/Debug/"*.dll "$App/" 2>/dev/null || true; done
    cp "$top/AppExtensionDev/src/Template/AppConfig.dat" "$App/"
    cp "$top/AppExtensionDev/src/Docs/"* "$App/Docs/"
    ln -sf AppRegstn.exe "$App/AppRegstn.exe "
    # Mono looks for AppExtsn's libraries in the run folder, its start path being a Windows one.
    ln -sf "C:/Program Files/MelriBex/AppExtension/WmiStandIn.dll" "$R/"
    # The stand-ins under stubs/, where the programs look for the Windows ones.
    Ps='C:/Windows/System32/WindowsPowerShell/v1.0'
    mkdir -p "$R/$Ps"
    cp "$top/stubs/powershell.exe" "$R/$Ps/"
    ln -sfn System32 "$R/C:/Windows/system32"
    for Lit in "$Ps" "${Ps/System32/system32}"; do ln -sf "$Ps/powershell.exe" "$R/${Lit//\//\\}\\powershell.exe"; done
    cp "$top/stubs/lic.exe" "$App/"
    cp "$top/stubs/btext.exe" "$App/SGPSApps/"
    ln -sf btext.exe "$App/SGPSApps/btext.exe "
    cp /usr/bin/xclock "$R/C:/Windows/System32/notepad.exe"
    ln -sfn "C:/Windows/System32" "$R/System32"
    run AppRegstn.exe $Inst QwFyNjUdYkIRRmzU MSIInstall
    # Mono keeps the key as appextension; Windows gives it back as AppExtension, the name UninstallDev looks for.
    ln -sfn appextension "$R/home/.mono/registry/CurrentUser/software/melribex/AppExtension" ;;
start)
    # Mono makes the temp folder under its literal Windows name too; the next start would then
    # delete the real one before its copy (README), so each start begins from the real one alone,
    # its AppConfig.tmp a link to the literal name that AppExtsn's FileInfo.Exists looks at.
    Lit="$R/C:\\users\\$(id -un)\\AppData\\Local\\MelriBex"
    rm -rf "$Lit" "$Lit\\AppConfig.tmp"
    mkdir -p "$R/C:/users/$(id -un)/AppData/Local/MelriBex"
    ln -sf "$Lit\\AppConfig.tmp" "$R/C:/users/$(id -un)/AppData/Local/MelriBex/AppConfig.tmp"
    run AppRegstn.exe AppExtension0
    run AppExtsnStartUp.exe ${2:-$Inst} ;;
lookup)
    run AppRegstn.exe AppExtension0 ;;
uninstall)
    run UninstallDev.exe ${2:-} ;;
*)
    sed -n 2,9p "$top/run.sh"; exit 2 ;;
esac
