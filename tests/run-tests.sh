#!/usr/bin/env bash
# Runs every test project with NUnit's console runner under Mono, from the install folder of the
# run folder that `run.sh test` lays out, so the programs' own path handling sees a Windows path.
set -u
top=$(cd "$(dirname "$0")/.." && pwd)
passed=0 failed=0
for dll in "$top"/tests/*/bin/Debug/*.Tests.dll; do
    name=$(basename "$dll" .dll)
    xml="$RUN/$name.xml"
    # Each test project starts from the installed registry, in a HOME of its own.
    cp -r "$RUN/home" "$RUN/$name"
    # A message box that no answer reached would hold its test for good: the project's run ends
    # after 20 minutes, and the names of the tests show which one it was.
    HOME="$RUN/$name" MONO_PATH=$(dirname "$dll") timeout 1200 mono --debug 'C:\Program Files\MelriBex\AppExtension\nunit3-console.exe' --inprocess --domain=None --noheader \
        --labels=Before --result="$xml" "$dll"
    p=$(grep -o 'passed="[0-9]*"' "$xml" | head -1 | tr -dc 0-9)
    f=$(grep -o 'failed="[0-9]*"' "$xml" | head -1 | tr -dc 0-9)
    passed=$((passed + ${p:-0})) failed=$((failed + ${f:-1}))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ] && [ "$passed" -gt 0 ]
