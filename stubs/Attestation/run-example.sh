#!/usr/bin/env bash
# Runs the framework example against the stand-in for the attestation web service: builds both, starts the
# stand-in on 127.0.0.1, runs the example under mono, stops the stand-in, exits with the example's exit code.
# Run from the repo root:  bash stubs/Attestation/run-example.sh   (port: ATTESTATION_PORT, default 18081)
set -u

ROOT="$(cd "$(dirname "$0")/../.." && pwd)"
PORT="${ATTESTATION_PORT:-18081}"
STANDIN_DIR="$ROOT/stubs/Attestation"
EXAMPLE_DIR="$ROOT/JalnorexPap05FrameworkUI/example"
LOG="$(mktemp /tmp/attestation-example.XXXXXX)"
STANDIN_PID=
cleanup() {
  [ -n "$STANDIN_PID" ] && kill "$STANDIN_PID" 2>/dev/null && wait "$STANDIN_PID" 2>/dev/null
  rm -f "$LOG"
}
trap cleanup EXIT

if ! { dotnet build -nologo -v q "$STANDIN_DIR/AttestationStandIn.vbproj" &&
       dotnet build -nologo -v q "$EXAMPLE_DIR/FrameworkExample.vbproj"; } >"$LOG" 2>&1; then
  cat "$LOG"; echo "build failed" >&2; exit 1
fi

mono "$STANDIN_DIR/bin/Debug/net48/AttestationStandIn.exe" --port "$PORT" >"$LOG" 2>&1 &
STANDIN_PID=$!

# wait for the stand-in's "listening on" line (up to 30 s)
for _ in $(seq 1 150); do
  grep -q '^listening on ' "$LOG" && break
  kill -0 "$STANDIN_PID" 2>/dev/null || break
  sleep 0.2
done
if ! grep -q '^listening on ' "$LOG"; then
  cat "$LOG" >&2; echo "the stand-in did not start" >&2; exit 1
fi
grep '^listening on ' "$LOG"

mono "$EXAMPLE_DIR/bin/Debug/net48/FrameworkExample.exe" "http://127.0.0.1:$PORT/attestation.asmx"
RC=$?
[ $RC -ne 0 ] && { echo "--- stand-in log" >&2; cat "$LOG" >&2; }
exit $RC
