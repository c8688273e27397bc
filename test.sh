#!/usr/bin/env bash
# Builds every part in Foxtrot.sln, then runs all tests under Mono (on Xvfb when there is no display).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build Foxtrot.sln -nologo -v q -clp:ErrorsOnly
if [ -z "${DISPLAY:-}" ]; then
  Xvfb :97 -screen 0 1280x1024x24 -nolisten tcp >/dev/null 2>&1 &
  xvfb=$!; trap 'kill $xvfb' EXIT; export DISPLAY=:97; sleep 1
fi
export MONO_IOMAP=all
mkdir -p "/usr/share/Foxtrot Suite"   # the data folder the installer makes on Windows
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
mapfile -t dlls < <(find tests -path '*/bin/*' -name '*.Tests.dll' | sort)
[ ${#dlls[@]} -eq 0 ] || mono "$runner" "${dlls[@]}" -parallel none
