#!/usr/bin/env bash
# Stops what scripts/start.sh started (by the process ids it wrote into .run/).
RUN="$(cd "$(dirname "$0")/.." && pwd)/.run"
for name in nginx fastcgi sqlserver; do
  f="$RUN/$name.pid"
  [ -f "$f" ] || continue
  pid=$(cat "$f")
  if kill -0 "$pid" 2>/dev/null; then
    kill -TERM -- "-$pid" 2>/dev/null || kill -TERM "$pid" 2>/dev/null
    for _ in $(seq 1 20); do kill -0 "$pid" 2>/dev/null || break; sleep 0.25; done
    kill -KILL -- "-$pid" 2>/dev/null || true
    echo "stopped $name"
  fi
  rm -f "$f"
done
exit 0
