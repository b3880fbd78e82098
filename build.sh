#!/usr/bin/env bash
# Builds every project. "test" then runs the tests; "start [ARGS]" starts the host stand-in with
# the add-in (ARGS: see README).
set -euo pipefail
cd "$(dirname "$0")"
# The restore goes to the package registry directly, not through a proxy set for the add-in.
env -u http_proxy -u HTTP_PROXY -u https_proxy -u HTTPS_PROXY dotnet build OPTiDocs.slnx -nologo -v q -clp:ErrorsOnly
export MONO_IOMAP=all
case "${1:-}" in
  test)
    runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
    # A fresh HOME gives the tests an empty registry.
    log=$(mktemp)
    HOME=$(mktemp -d) xvfb-run -a mono --debug "$runner" \
      tests/bin/Debug/net48/OPTiDocs.Tests.dll -parallel none -noshadow | tee "$log"
    status=${PIPESTATUS[0]}
    sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\).*/\1 \2 \3/p' "$log" |
      { read -r total errors failed; echo "$((total - errors - failed)) passed, $((errors + failed)) failed"; }
    exit "$status" ;;
  start)
    shift
    if [ -z "${DISPLAY:-}" ]; then set -- xvfb-run -a mono stubs/Host/bin/Debug/net48/HostStandIn.exe "$@"
    else set -- mono stubs/Host/bin/Debug/net48/HostStandIn.exe "$@"; fi
    exec "$@" ;;
esac
