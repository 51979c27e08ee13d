#!/usr/bin/env bash
# Runs a Windows .exe under Wine, the Windows replacement on these Linux machines.
# Usage: bash stubs/wine-run.sh path/to/program.exe [arguments...]
# It makes or refreshes the project's own Wine prefix (.wine/, git-ignored): Windows 10.0 build
# 10240 version values, no crash debugger, and the stand-in tools of stubs/WinTools copied into
# its system32 as sfc, dism, powercfg, chkntfs, gpupdate and wmic. It starts Xvfb when no display
# is set, and runs the program under a pseudo-terminal, so console programs work; the program's
# exit code is this script's exit code.
set -euo pipefail
root=$(cd "$(dirname "$0")/.." && pwd)
exe=$(realpath "$1"); shift
export WINEPREFIX="$root/.wine" WINEARCH=win64 WINEDEBUG=-all
# Wine has its own dism and wmic, which it would load instead of the stand-ins copied below.
export WINEDLLOVERRIDES="winedbg.exe=d;dism.exe,wmic.exe=n"

# Wine 8 leaves a stale frame behind each exception that a .NET program catches; the startup hook
# of stubs/WineExceptionFrames removes it before the next one (see the comment at its top).
hook="$root/out/wineframes"
if [ ! -f "$hook/WineExceptionFrames.dll" ]; then
  dotnet build "$root/stubs/WineExceptionFrames" -c Release -o "$hook" >/dev/null
fi

if [ -z "${DISPLAY:-}" ]; then
  export DISPLAY=:97
  Xvfb "$DISPLAY" -screen 0 1280x1024x24 -nolisten tcp >/dev/null 2>&1 &
  xvfb=$!
  trap 'kill $xvfb 2>/dev/null || true' EXIT
  sleep 1
fi

if [ ! -f "$WINEPREFIX/system.reg" ]; then
  # Without .NET Framework and browser engines, so that no installer asks to download them.
  WINEDLLOVERRIDES="winedbg.exe=d;mscoree=d;mshtml=d" wine wineboot -i >/dev/null 2>&1
  wineserver -w
fi
key='HKLM\Software\Microsoft\Windows NT\CurrentVersion'
wine reg add "$key" /v CurrentVersion /d 10.0 /f >/dev/null 2>&1
wine reg add "$key" /v CurrentMajorVersionNumber /t REG_DWORD /d 10 /f >/dev/null 2>&1
wine reg add "$key" /v CurrentMinorVersionNumber /t REG_DWORD /d 0 /f >/dev/null 2>&1
wine reg add "$key" /v CurrentBuildNumber /d 10240 /f >/dev/null 2>&1
wine reg delete "$key\\AeDebug" /v Debugger /f >/dev/null 2>&1 || true
# Wine's own TrueType fonts, where its GDI+ finds them: its sans serif fallback is Tahoma, and the
# status marks of the main window use Marlett.
cp /usr/share/wine/fonts/{tahoma,tahomabd,marlett}.ttf "$WINEPREFIX/drive_c/windows/Fonts/"

tools="$root/out/wintools"
if [ ! -f "$tools/wintools.exe" ]; then
  dotnet publish "$root/stubs/WinTools" -c Release -o "$tools" >/dev/null
fi
sys32="$WINEPREFIX/drive_c/windows/system32"
# Folders that Windows has and Wine's prefix lacks, which Windows Update's reset and the
# temp-data task empty.
mkdir -p "$WINEPREFIX/drive_c/windows/"{SoftwareDistribution/Download,prefetch,temp} "$sys32/catroot2"
cp -r "$tools"/. "$sys32"/
for tool in sfc dism powercfg chkntfs gpupdate wmic; do cp "$tools/wintools.exe" "$sys32/$tool.exe"; done

# Wine's desktop process is started here, off the pseudo-terminal below, so that it does not keep
# that terminal open (and the run waiting) after the program has ended.
wine rundll32.exe user32.dll,GetDesktopWindow </dev/null >/dev/null 2>&1 || true

cd "$(dirname "$exe")"
export DOTNET_STARTUP_HOOKS="Z:${hook//\//\\}\\WineExceptionFrames.dll"
args=""
[ $# -eq 0 ] || args=$(printf ' %q' "$@")
script -qec "wine $(printf '%q' "$exe")$args" /dev/null
