#!/bin/sh
# Browser stand-in: a web browser is a host program that is not rebuilt here. Mono's Process.Start
# runs a file found under the address's own path on PATH (links under stubs/browser and
# stubs/browser-dir point here), so the address is rebuilt from this script's path ($0) and printed.
echo "browser stand-in: $(echo "$0" | sed -e 's|^.*/http:/*|http://|')"
