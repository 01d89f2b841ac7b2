#!/usr/bin/env bash
# Installs what DalriVel needs on Debian (run as root) and makes this machine's settings.
set -euo pipefail
export DEBIAN_FRONTEND=noninteractive
apt-get update -qq
apt-get install -y -qq mono-complete xvfb xauth sqlite3 libmono-sqlite4.0-cil > /dev/null
