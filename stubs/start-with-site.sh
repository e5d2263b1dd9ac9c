#!/usr/bin/env bash
# Starts the stand-in site (stubs/VideoSite, serving stubs/VideoSite/site) on a port of this machine,
# then the program under Mono, which reaches it through http_proxy; stops the site when the program
# exits. Build first with `dotnet build`; PORT chooses the port (8080 unless set). Links and folders
# go to xdg-open, which hands them to BROWSER: stubs/browser unless BROWSER is set.
set -euo pipefail
root="$(cd "$(dirname "$0")/.." && pwd)"
port="${PORT:-8080}"
export BROWSER="${BROWSER:-$root/stubs/browser}"
mono "$root/stubs/VideoSite/bin/Debug/net48/VideoSite.exe" "$port" "$root/stubs/VideoSite/site" &
site=$!
trap 'kill $site' EXIT
sleep 1
cd "$root/src/bin/Debug/net48"
http_proxy="http://127.0.0.1:$port" MONO_IOMAP=all mono Crudevideodownloader.exe
