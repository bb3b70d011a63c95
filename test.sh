#!/bin/sh
# Builds and runs every test. The program's tests open its window, so run this with a display,
# for example: xvfb-run -a ./test.sh
set -e
cd "$(dirname "$0")"
for project in 001_FenbeRex/tests 002_SpeechLib/tests; do
    dotnet test "$project"
done
