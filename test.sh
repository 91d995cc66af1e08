#!/usr/bin/env bash
# Builds the five parts, the host stand-ins and the tests, then runs every test under Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build All.slnx
bin=bin/Debug/net48
# The subassembly tests want the console runner beside them: the host's executable folder is theirs.
xvfb-run -a mono Subassembly.Tests/$bin/xunit.console.exe Subassembly.Tests/$bin/Subassembly.Tests.dll \
  002_GEFAnalyser/tests/$bin/GEFAnalyser.Tests.dll 004_RentaRo/tests/$bin/RentaRo.Tests.dll
