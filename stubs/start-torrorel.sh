#!/usr/bin/env bash
# Start command for TorroRel on this Linux machine under Mono, with the stand-ins of stubs/ for
# what it needs from Windows: WMI (System.Management), the scanner maker's csp2.dll with a scanner
# on COM3 (libcsp2.so and devices/) and the browser (browser.sh). The run's folder (run/torrorel)
# is the working folder: its config.json points attachRedirect at the browser stand-in, and the
# scanner's stored barcodes are laid anew at each start. Without a display it runs under Xvfb.
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
run=${1:-$root/run/torrorel}
dotnet build "$root/001_TorroRel/src" -nologo -v q
dotnet build "$root/stubs/System.Management" -nologo -v q
mkdir -p "$run/stubs"
cp "$root/stubs/System.Management/bin/Debug/net48/System.Management.dll" "$run/stubs/"
gcc -shared -fPIC -o "$run/stubs/libcsp2.so" "$root/stubs/csp2/csp2.c"
rm -rf "$run/devices"
cp -r "$root/stubs/devices" "$run/devices"
cp "$root/001_TorroRel/src/barcode.ico" "$run/"
cat > "$run/config.json" <<JSON
{
  "uploadEndpoint": "http://localhost:8089/upload",
  "attachRedirect": "$root/stubs/browser.sh\\" \\"http://localhost:8089/attach"
}
JSON
cd "$run"
export WMI_STUB_DIR="$run/devices" CSP2_STUB_DIR="$run/devices" BROWSER_STUB_LOG="$run/browser.log"
export MONO_PATH="$run/stubs" LD_LIBRARY_PATH="$run/stubs${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
display=""
[ -n "${DISPLAY:-}" ] || display="xvfb-run -a"
# Mono names another process after its executable file: a copy of mono named TorroRel lets Main find a running TorroRel.
cp "$(readlink -f "$(command -v mono)")" "$run/stubs/TorroRel" 2>/dev/null || [ -x "$run/stubs/TorroRel" ]
exec $display "$run/stubs/TorroRel" "$root/001_TorroRel/src/bin/Debug/net48/TorroRel.exe"
