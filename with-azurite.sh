#!/usr/bin/env bash
# Runs the given command with Azurite's table service (in memory) on 127.0.0.1:10002, the
# development-storage endpoint, and stops it after. Installs Azurite from npm when it is missing.
set -euo pipefail
cd "$(dirname "$0")"
[ -x node_modules/.bin/azurite-table ] || npm ci --no-audit --no-fund
node_modules/.bin/azurite-table --inMemoryPersistence --skipApiVersionCheck --disableProductStyleUrl \
  --tableHost 127.0.0.1 --tablePort 10002 --silent >/dev/null &
azurite=$!
trap 'kill "$azurite" 2>/dev/null || true' EXIT
for _ in $(seq 1 60); do
  (exec 3<>/dev/tcp/127.0.0.1/10002) 2>/dev/null && break
  kill -0 "$azurite" || { echo "azurite did not start" >&2; exit 1; }
  sleep 0.5
done
"$@"
