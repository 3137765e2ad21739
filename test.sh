#!/bin/bash
# Installs what is missing, builds, starts the site (start.sh) and runs the tests against it.
set -e
cd "$(dirname "$0")"
./install.sh
./start.sh
dotnet test tests/PendingAdvanceRefunds.Tests
