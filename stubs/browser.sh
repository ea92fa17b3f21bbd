#!/bin/sh
# Stand-in for the web browser that Process.Start opens an address in (Mono never opens a URL):
# records each address it is asked to open, on standard output and appended to the file named by
# BROWSER_STUB_LOG (browser.log in the working folder when unset).
echo "browser: $1"
echo "$1" >> "${BROWSER_STUB_LOG:-browser.log}"
