#!/usr/bin/env bash
# Builds every part and runs every test. Needs Mono, and a display for the Windows Forms tests
# (see README.md). The site is started for the tests that talk to it, and the test projects run
# one after another, since several of them use the site's one database.
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build LocalInformation.sln -nologo || exit 1
002_ALNEVO/start-site.sh --no-build || exit 1
dotnet test LocalInformation.sln --no-build -m:1 "$@"
status=$?
002_ALNEVO/start-site.sh stop
exit $status
