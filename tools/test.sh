#!/bin/bash
# Builds the program and its tests, starts the mail servers with empty mailboxes, and runs the
# tests under Xvfb as a new user (a fresh HOME), with stubs/ on PATH.
set -e
cd "$(dirname "$0")/.."
dotnet build tests/SecureMessenger.Tests.vbproj -nologo -v q
bash tools/mailservers.sh --clean
mkdir -p "/opt/Common Files"
runner=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net452/xunit.console.exe)
log=$(mktemp)
set +e
home=$(mktemp -d)
# No sound card here: without ALSA's null device each system sound holds a pool thread for good.
echo 'pcm.!default { type null }' > "$home/.asoundrc"
HOME=$home MONO_IOMAP=all PATH="$PWD/stubs:$PATH" timeout 1800 xvfb-run -a -s "-screen 0 1280x1024x24" \
  mono "$runner" tests/bin/Debug/net48/SecureMessenger.Tests.dll -parallel none -noshadow -noappdomain "$@" 2>&1 | tee "$log"
rc=${PIPESTATUS[0]}
summary=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' "$log" | tail -1)
rm -f "$log"
# Mono's finalizers may throw from disposed forms once the runner is done: the summary decides.
[ -n "$summary" ] || { echo "no test summary (runner exit code $rc)"; exit 1; }
read -r total errors failed skipped <<<"$(echo "$summary" | tr -dc '0-9 ' | tr -s ' ')"
echo "$((total - failed - skipped)) passed, $((failed + errors)) failed, $skipped skipped"
[ "$total" -gt 0 ] && [ $((failed + errors)) -eq 0 ]
