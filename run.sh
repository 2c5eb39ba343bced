#!/usr/bin/env bash
# One entry point for building, testing and starting the programs (see README).
#   bash run.sh build            builds everything into bin/
#   bash run.sh test             builds, then runs the tests under Mono and Xvfb
#   bash run.sh servers          starts the SQL Server stand-ins: local (127.0.0.1,14330) and
#                                update server (updates.example,14321, seeded from sql/)
#   bash run.sh afip [N] [user]  starts AFIP for company N (default 1)
#   bash run.sh updater [opts]   runs the Updater
# Forms open on $DISPLAY, or under Xvfb where there is none.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
DATA=${DATA:-$PWD/.data}

# Forms need a display: the session's own, or else a virtual one (Xvfb).
x() { if [ -n "${DISPLAY:-}" ]; then "$@"; else xvfb-run -a "$@"; fi; }

build() { dotnet build all.sln -nologo -v q -clp:ErrorsOnly; }

server() { # port folder seeds...
  local port=$1 dir=$2; shift 2
  local seeds=(); for s in "$@"; do seeds+=(--seed "$s"); done
  mkdir -p "$dir"
  nohup dotnet bin/SqlServer/SqlServer.dll --port "$port" --data "$dir" "${seeds[@]}" >"$dir.log" 2>&1 &
  for _ in $(seq 1 300); do (exec 3<>/dev/tcp/127.0.0.1/"$port") 2>/dev/null && return 0; sleep 0.2; done
  echo "server on port $port did not start (see $dir.log)" >&2; return 1
}

case "${1:-}" in
  build) build ;;
  test)
    build
    xvfb-run -a mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe bin/Tests.dll -noshadow ;;
  servers)
    grep -q "updates.example" /etc/hosts || echo "127.0.0.1 updates.example" >> /etc/hosts
    server 14321 "$DATA/update" sql/*.sql
    server 14330 "$DATA/local" stubs/SqlServer/local.sql
    [ -f bin/DAZ001.dat ] || printf 'Servidor=127.0.0.1,14330\nUsuario=sa\nPassword=sa\n' > bin/DAZ001.dat
    echo "servers running; configuration bin/DAZ001.dat" ;;
  afip) shift; LANG=es_AR.UTF-8 x mono bin/AFIP.exe "$@" ;;
  updater) shift; x mono bin/Updater.exe "$@" ;;
  *) sed -n '2,9p' "$0"; exit 2 ;;
esac
