#!/usr/bin/env bash
# Builds the add-in, the stand-ins, the example and the tests, then runs the tests under Mono in
# Xvfb. Installs what a new Debian machine lacks. Ends with the line "N passed, N failed".
set -eu
cd "$(dirname "$0")"

need=""
command -v mono >/dev/null || need="$need mono-complete"
command -v xvfb-run >/dev/null || need="$need xvfb xauth"
[ -e /usr/lib/libgdiplus.so ] || [ -e /usr/lib/libgdiplus.so.0 ] || ls /usr/lib/*/libgdiplus.so* >/dev/null 2>&1 || need="$need libgdiplus"
if [ -n "$need" ]; then
  apt-get update -qq
  DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null
fi

dotnet build tests/AlviRo.Tests.vbproj -nologo -v q
dotnet build example/Example.vbproj -nologo -v q
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
runner="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"

# The registry (both hives) and HOME go to a temporary folder, so the tests touch nothing here.
scratch=$(mktemp -d)
trap 'rm -rf "$scratch"' EXIT
set +e
HOME="$scratch" MONO_REGISTRY_PATH="$scratch/registry" MONO_IOMAP=all \
  xvfb-run -a -s "-screen 0 1280x1024x24" \
  mono "$runner" tests/bin/Debug/net48/AlviRo.Tests.dll -noshadow -parallel none -noautoreporters | tee "$scratch/out.txt"
status=${PIPESTATUS[0]}
set -e
summary=$(grep -E "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+" "$scratch/out.txt" | tail -n 1)
total=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$summary")
errors=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$summary")
failed=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$summary")
skipped=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$summary")
failed=$((${failed:-0} + ${errors:-0}))
echo "$(( ${total:-0} - failed - ${skipped:-0} )) passed, $failed failed"
[ "$status" -eq 0 ] && [ -n "$summary" ] && [ "$failed" -eq 0 ]
