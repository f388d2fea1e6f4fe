#!/usr/bin/env bash
# One entry point for building, testing and starting the product (see README.md).
set -euo pipefail
cd "$(dirname "$0")"
XUNIT=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe

build() {
    dotnet build EvneNo.sln -nologo -v q -clp:ErrorsOnly
}

# Creates or upgrades a PostgreSQL database from 005_EvneNoServerData/Database (default: evneno).
db() {
    005_EvneNoServerData/Database/apply.sh "${1:-evneno}" ${2:-}
}

# Builds everything, creates a fresh test database (TEST_DB, default evneno_test) and runs all tests;
# prints "N passed, N failed".
test_all() {
    local test_db=${TEST_DB:-evneno_test}
    build
    db "$test_db" --fresh
    sed -i "s/Database=[^;]*;/Database=$test_db;/" tests/EvneNo.Tests/bin/Debug/EvneNo.Tests.dll.config
    local total=0 failed=0 skipped=0 status=0
    for dll in tests/EvneNo.Tests/bin/Debug/EvneNo.Tests.dll tests/EvneNoConsoleDialogs.Tests/bin/Debug/EvneNoConsoleDialogs.Tests.dll; do
        [ -f "$dll" ] || continue
        local out
        # Mono's System.Web (Membership) reads <system.web> of a program it does not host from "<entry assembly>.config";
        # the runner's test domain has no entry assembly, so System.Web looks for System.Web.dll.config: the tests' config.
        # Mono's configuration system is not thread-safe where two threads first read a section: the tests run one at a time.
        out=$(cd "$(dirname "$dll")" && { [ ! -f "$(basename "$dll").config" ] || cp "$(basename "$dll").config" System.Web.dll.config; } \
            && mono "$XUNIT" "$(basename "$dll")" -noshadow -parallel none 2>&1) || status=1
        echo "$out"
        local summary
        summary=$(echo "$out" | grep -E "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+" | tail -n 1)
        [ -n "$summary" ] || { status=1; continue; }
        local t e f s
        read -r t e f s < <(echo "$summary" | sed -E 's/.*Total: ([0-9]+), Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 \2 \3 \4/')
        total=$((total + t)); failed=$((failed + e + f)); skipped=$((skipped + s))
    done
    echo "$((total - failed - skipped)) passed, ${failed} failed, ${skipped} skipped"
    [ "$status" -eq 0 ] && [ "$failed" -eq 0 ] && [ "$total" -gt 0 ]
}

case "${1:-}" in
    build) build ;;
    db) db "${2:-}" "${3:-}" ;;
    test) test_all ;;
    *) echo "usage: ./run.sh build | db [name [--fresh]] | test"; exit 2 ;;
esac
