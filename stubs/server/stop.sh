#!/bin/bash
# Stops the stand-in web server that start.sh started, by the pid it wrote.
cd "$(dirname "$0")/../.."
pidfile=out/server/server.pid
if [ -f $pidfile ]; then
  kill "$(cat $pidfile)" 2>/dev/null
  rm -f $pidfile
fi
exit 0
