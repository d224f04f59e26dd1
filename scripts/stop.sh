#!/bin/bash
# Stops what scripts/start.sh started.
run=$(cd "$(dirname "$0")/.." && pwd)/run
for name in nginx fastcgi sqlserver; do
	[ -f "$run/$name.pid" ] && kill "$(cat "$run/$name.pid")" 2>/dev/null
	rm -f "$run/$name.pid"
done
true
