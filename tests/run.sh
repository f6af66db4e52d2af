#!/usr/bin/env bash
# Runs the tests (README) under the stand-ins (stubs/env.sh) and Xvfb; build first (dotnet build DORVONIA.slnx).
# The setup screen's tests open DORVONIA's main window as the start tests do, and a main window ends its process
# when it goes (frmMain's Closing calls End), so they run in a test process of their own.
set -e
cd "$(dirname "$0")/.."
. stubs/env.sh
xvfb-run -a dotnet test DORVONIA.slnx --no-build --filter "FullyQualifiedName!~SetupScreenTests&FullyQualifiedName!~FactoryDefaultsTests"
xvfb-run -a dotnet test DORVONIA.slnx --no-build --filter "FullyQualifiedName~SetupScreenTests"
xvfb-run -a dotnet test DORVONIA.slnx --no-build --filter "FullyQualifiedName~FactoryDefaultsTests"
