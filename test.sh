#!/usr/bin/env bash
# Builds both programs and runs all tests. First starts what they need: MariaDB with the shop schema
# (001_xWebConfigGenerator/setup-db.sh), the web host (001_xWebConfigGenerator/start.sh), and an X display (xvfb-run).
set -e
cd "$(dirname "$0")"
dotnet build all.slnx
001_xWebConfigGenerator/setup-db.sh
curl -s -o /dev/null http://127.0.0.1:8080/ || 001_xWebConfigGenerator/start.sh
export LD_LIBRARY_PATH="$PWD/001_xWebConfigGenerator/src/bin"
xvfb-run -a dotnet test all.slnx --no-build
