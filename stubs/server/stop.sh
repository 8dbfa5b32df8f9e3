#!/bin/bash
# Stops the stand-in web server that start.sh started, by the pid it wrote.
cd "$(dirname "$0")/../.."
pidfile=out/server/server.pid
if [ -f $pidfile ]; then
  kill "$(cat $pidfile)" 2>/dev/null
  rm -f $pidfile
fi
port=$(sed -n 's/.*key="Port" value="\([0-9]*\)".*/\1/p' stubs/server/app.config)
pointer=${TMPDIR:-/tmp}/stubserver-$port.dir
if [ "$(cat "$pointer" 2>/dev/null)" = "$(pwd)/out/server" ]; then rm -f "$pointer"; fi
exit 0
