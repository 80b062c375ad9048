#!/usr/bin/env bash
# Builds every part and runs every test. Needs Mono, and a display for the Windows Forms tests
# (see README.md).
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet test LocalInformation.sln "$@"
