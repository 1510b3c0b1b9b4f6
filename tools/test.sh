#!/usr/bin/env bash
# Builds the program and runs every test: starts a throwaway sample court database, runs the
# xunit tests under Mono inside a virtual X display, stops the database, and prints
# "N passed, N failed" from the run's own results. Exits non-zero when a test fails.
set -u
cd "$(dirname "$0")/.."
export PCJIMS_DB_PORT="${PCJIMS_DB_PORT:-55432}"
export MONO_IOMAP=all LANG=en_US.UTF-8
# The tests' settings (Mono keeps them under $HOME) and desktop dump files stay apart from the user's.
export DOTNET_CLI_HOME="${DOTNET_CLI_HOME:-$HOME}" NUGET_PACKAGES="${NUGET_PACKAGES:-$HOME/.nuget/packages}"
export HOME="$(mktemp -d)"
unset LC_ALL
results="$(mktemp -d)"
bash db/sampledb.sh start "$PCJIMS_DB_PORT" || { echo "could not start the sample database"; exit 1; }
trap 'bash db/sampledb.sh stop "$PCJIMS_DB_PORT" >/dev/null 2>&1' EXIT
xvfb-run -a -s "-screen 0 1280x1024x24" \
  dotnet test tests/OBVOTIX.Tests.vbproj --logger "trx;LogFileName=results.trx" --results-directory "$results" "$@"
status=$?
counters=$(grep -o '<Counters [^>]*>' "$results"/results.trx 2>/dev/null)
passed=$(sed -n 's/.* passed="\([0-9]*\)".*/\1/p' <<<"$counters")
failed=$(sed -n 's/.* failed="\([0-9]*\)".*/\1/p' <<<"$counters")
echo "${passed:-0} passed, ${failed:-0} failed"
if [ -z "$counters" ]; then exit 1; fi
exit $status
