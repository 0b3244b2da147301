#!/usr/bin/env bash
# Installs what is missing (Debian packages, NuGet), builds everything, then
#   ./run.sh test                         runs the tests under mono inside Xvfb
#   ./run.sh example [UID [TipJurnal [IdAuthor]]]
#                                         starts the SQL Server stand-in with database/erp.sql and
#                                         example/data.sql and opens the example form
set -euo pipefail
cd "$(dirname "$0")"

missing=()
for package in mono-complete libgdiplus libsqlite3-0 xvfb xauth xdotool gcc libx11-dev; do
    dpkg -s "$package" >/dev/null 2>&1 || missing+=("$package")
done
if [ ${#missing[@]} -gt 0 ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${missing[@]}" >/dev/null
fi

dotnet build ErpClient.slnx -nologo -v quiet -clp:ErrorsOnly
export LANG=en_US.UTF-8
unset LC_ALL

case "${1:-test}" in
test)
    runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
    # A run that hangs (seen once under Mono's message loops) is stopped after 300 s with exit code 124.
    xvfb-run -a -s "-screen 0 1280x1024x24" timeout 300 mono "$runner" tests/bin/Debug/Tests.dll -noshadow
    ;;
example)
    shift
    server_log=$(mktemp)
    mono stubs/SqlServer/bin/Debug/SqlServerStandIn.exe 0 database/erp.sql example/data.sql >"$server_log" &
    server=$!
    trap 'kill $server 2>/dev/null' EXIT
    until grep -q listening "$server_log"; do sleep 0.2; done
    port=$(sed -n 's/.*127.0.0.1://p' "$server_log")
    connection="UID=${1:-ana};PWD=x;Data Source=127.0.0.1,$port;Initial Catalog=erp"
    if [ -n "${DISPLAY:-}" ]; then
        mono example/bin/Debug/Example.exe "$connection" "${2:-1}" "${3:-1}"
    else
        xvfb-run -a -s "-screen 0 1280x1024x24" mono example/bin/Debug/Example.exe "$connection" "${2:-1}" "${3:-1}"
    fi
    ;;
esac
