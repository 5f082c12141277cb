#!/usr/bin/env bash
# One-time setup of a Debian machine: Mono, SQLite, Xvfb and libgdiplus (the .NET SDK, gcc and make are expected).
set -euo pipefail
export DEBIAN_FRONTEND=noninteractive
apt-get update -qq
apt-get install -y -qq mono-devel libmono-sqlite4.0-cil libsqlite3-0 sqlite3 xvfb xauth xdotool libgdiplus make gcc >/dev/null
