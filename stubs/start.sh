#!/usr/bin/env bash
# Starts FlickrCrawler against the stand-in Flickr service (stubs/FlickrStub, with its example
# data.xml): builds both, starts the stand-in, runs the program through it as an HTTP proxy and
# stops the stand-in when the program ends. Arguments go to the program: "/u" is the unattended run.
set -eu
root="$(cd "$(dirname "$0")/.." && pwd)"
port="${FLICKR_STUB_PORT:-8089}"
dotnet build -nologo -v q "$root/stubs/FlickrStub/FlickrStub.vbproj" >/dev/null
dotnet build -nologo -v q "$root/src/FlickrCrawler.vbproj" >/dev/null
mono "$root/stubs/FlickrStub/bin/Debug/net48/FlickrStub.exe" "$port" "$root/stubs/FlickrStub/data.xml" &
stub=$!
trap 'kill $stub' EXIT
for i in $(seq 50); do (exec 3<>"/dev/tcp/127.0.0.1/$port") 2>/dev/null && break; sleep 0.2; done
MONO_IOMAP=all http_proxy="http://127.0.0.1:$port" mono "$root/src/bin/Debug/net48/FlickrCrawler.exe" "$@"
