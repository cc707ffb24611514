#!/usr/bin/env bash
# Builds both programs and runs all tests. First starts what they need: MariaDB with the shop schema
# (xWebConfigGenerator/setup-db.sh), the web host (xWebConfigGenerator/start.sh), and an X display (xvfb-run).
set -e
cd "$(dirname "$0")"
dotnet build all.slnx
xWebConfigGenerator/setup-db.sh
curl -s -o /dev/null http://127.0.0.1:8080/ || xWebConfigGenerator/start.sh
export LD_LIBRARY_PATH="$PWD/xWebConfigGenerator/src/bin"
xvfb-run -a dotnet test all.slnx --no-build
