#!/usr/bin/env bash
# Starts the site afresh (start.sh: demo data reloaded) and runs the tests against it.
set -euo pipefail
cd "$(dirname "$0")"
./start.sh
for p in chromium chromium-driver; do
  dpkg -s "$p" >/dev/null 2>&1 || { apt-get update -q; DEBIAN_FRONTEND=noninteractive apt-get install -y -q chromium chromium-driver; break; }
done
dotnet test tests/DischargeEntry.Tests/DischargeEntry.Tests.vbproj -nologo -v q --logger "console;verbosity=normal"
