#!/usr/bin/env bash
# Builds the program and its tests, then runs the tests under Mono in a temporary home (HOME,
# XDG_DATA_HOME and Mono's registry there), on a virtual display (Xvfb, with the openbox window
# manager) when there is none.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/Welvivia.Tests/Welvivia.Tests.vbproj -nologo -v q
runner=$(ls -d "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
home=$(mktemp -d)
trap 'rm -rf "$home"' EXIT
export HOME="$home" XDG_DATA_HOME="$home/.local/share" XDG_CONFIG_HOME="$home/.config" MONO_IOMAP=all
mkdir -p "$XDG_DATA_HOME"
if [ -z "${DISPLAY:-}" ]; then
    # A display of its own from :100 on: a free one, whose server is up and answering.
    for ecran in $(seq 100 199); do
        [ -e "/tmp/.X11-unix/X$ecran" ] || [ -e "/tmp/.X$ecran-lock" ] && continue
        Xvfb ":$ecran" -screen 0 1280x1024x24 -nolisten tcp >/dev/null 2>&1 &
        xvfb=$!
        for _ in $(seq 100); do [ -e "/tmp/.X11-unix/X$ecran" ] && break; sleep 0.05; done
        sleep 0.3
        if kill -0 "$xvfb" 2>/dev/null && [ -e "/tmp/.X11-unix/X$ecran" ]; then break; fi
        kill "$xvfb" 2>/dev/null
    done
    export DISPLAY=":$ecran"
    # A window manager, as on a desktop: without one Mono activates no window.
    openbox >/dev/null 2>&1 &
    wm=$!
    trap 'kill $wm $xvfb 2>/dev/null; rm -rf "$home"' EXIT
    sleep 0.5
fi
set +e
timeout 1200 mono "$runner" tests/Welvivia.Tests/bin/Debug/Welvivia.Tests.dll -noshadow -parallel none "$@" | tee "$home/sortie.txt"
code=${PIPESTATUS[0]}
set -e
# The closing line in the form that CI reads.
awk '/Total: [0-9]+/ { gsub(",", ""); for (i = 1; i <= NF; i++) { if ($i == "Total:") t = $(i+1); if ($i == "Failed:") f = $(i+1); if ($i == "Errors:") e = $(i+1); if ($i == "Skipped:") s = $(i+1) } }
     END { if (t != "") printf "%d passed, %d failed, %d skipped\n", t - f - e - s, f + e, s }' "$home/sortie.txt"
exit "$code"
