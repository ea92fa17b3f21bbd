#!/usr/bin/env bash
# Start command for DriverCopy on this Linux machine under Mono, standing in for a Windows PC.
# Without MONO_IOMAP the program's Windows paths are files of those literal names (../shared/HOST.md):
# the installed driver is the file 'c:\windows\system32\Drivers\ser2pl64.sys' in the working folder
# (the exe's folder here), and the shipped copy is the file 'app\ser2pl64.sys' in the folder above.
# The shipped Prolific driver can't be had: its stand-in is a placeholder of exactly 97280 bytes.
# The first run lays the folder out with an installed driver of another size; the event log's
# entries land as files under eventlog/.
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
run=${1:-$root/run/drivercopy}
dotnet build "$root/002_DriverCopy/src" -nologo -v q
if [ ! -d "$run/app" ]; then
    mkdir -p "$run/app"
    head -c 97280 /dev/zero > "$run/app\\ser2pl64.sys"
    echo "an installed driver of another size" > "$run/app/c:\\windows\\system32\\Drivers\\ser2pl64.sys"
fi
cp "$root"/002_DriverCopy/src/bin/Debug/net48/* "$run/app/"
cd "$run/app"
MONO_EVENTLOG_TYPE="local:$run/eventlog" mono DriverCopy.exe
echo "installed driver: $(stat -c %s 'c:\windows\system32\Drivers\ser2pl64.sys') bytes"
if [ -d "$run/eventlog" ]; then find "$run/eventlog" -type f -exec cat {} +; fi
