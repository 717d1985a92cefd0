#!/usr/bin/env bash
# Builds every part of the week planner into bin/ (see README.md).
set -euo pipefail
cd "$(dirname "$0")"
mkdir -p bin tests/bin
gcc -shared -fPIC -O2 -o bin/libdevice.so stubs/device.c
cp bin/libdevice.so tests/bin/
for project in vga/src/vga.vbproj Project1/src/Project1.vbproj WeekPlanner/src/WeekPlanner.vbproj Jahrx/src/Jahrx.vbproj tests/Tests.vbproj; do
  dotnet build "$project" -nologo -v quiet
done
