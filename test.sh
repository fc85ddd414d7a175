#!/usr/bin/env bash
# Builds and starts the site (start.sh), runs the tests against it, then stops what it started.
cd "$(dirname "$0")"
trap 'bash stop.sh' EXIT
bash start.sh || exit 1
dotnet test tests/Tests.vbproj -nologo
