#!/bin/bash
# Starts the stand-in web server (see Host.vb) in the background on 127.0.0.1 at the port of
# app.config's "Port": builds it into out/server/www/bin, lays out the site, makes the
# database out/server/stub.db from schema.sql when it is missing or older than the schema, writes
# out/server/server.pid and waits until it answers. Does nothing when a server already answers.
cd "$(dirname "$0")/../.."
port=$(sed -n 's/.*key="Port" value="\([0-9]*\)".*/\1/p' stubs/server/app.config)
answers() {
  python3 -c 'import sys, urllib.request; urllib.request.urlopen(sys.argv[1], timeout=5)' \
    "http://127.0.0.1:$port/primary/LifeCheck.ashx" 2>/dev/null
}
answers && exit 0
out=out/server
dotnet build stubs/server/StubServer.vbproj -nologo -v q -clp:ErrorsOnly || exit 1
mkdir -p $out/www
cp -r stubs/server/site/. $out/www/
if [ -f $out/stub.db ] && [ stubs/server/schema.sql -nt $out/stub.db ]; then rm -f $out/stub.db; fi
setsid mono $out/www/bin/StubServer.exe >$out/server.log 2>&1 </dev/null &
echo $! >$out/server.pid
for _ in $(seq 1 120); do
  answers && exit 0
  kill -0 "$(cat $out/server.pid)" 2>/dev/null || break
  sleep 0.5
done
echo "the stand-in server did not answer on port $port; see $out/server.log" >&2
exit 1
