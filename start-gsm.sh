#!/usr/bin/env bash
# Starts GSM_GPI under Xvfb with the GSM modem stand-in; its folders are under $GSM_ROOT (/tmp/gsmgpi).
set -eu
cd "$(dirname "$0")"
.ci/install
dotnet build 002_GSMGPI/src/GSM_GPI/GSM_GPI.csproj -nologo -v q
root=${GSM_ROOT:-/tmp/gsmgpi}
mkdir -p "$root/jobs" "$root/TMA/Archive" "$root/TMA/Error" "$root/XMLIn" "$root/inbox"
# regOptions reads the folders from the subkey GSMXMLOUTPath when it is there.
reg=~/.mono/registry/CurrentUser/software/sydavex/selvenex/gsmxmloutpath
mkdir -p "$reg"
cat > "$reg/values.xml" <<XML
<values>
<value name="GSMXMLOUTPath" type="string">$root/jobs</value>
<value name="XMLDrive" type="string">$root</value>
<value name="TMAparent" type="string">TMA</value>
<value name="XMLArchive" type="string">Archive</value>
<value name="XMLError" type="string">Error</value>
<value name="XMLIn" type="string">$root/XMLIn</value>
<value name="ComPort" type="string">$root/modem</value>
</values>
XML
gcc -shared -fPIC -o "$root/pty_modem_lines.so" stubs/pty_modem_lines.c -ldl
python3 stubs/gsm_modem.py --link "$root/modem" --inbox "$root/inbox" &
trap 'kill $!' EXIT
sleep 1
MONO_IOMAP=all xvfb-run -a env LD_PRELOAD="$root/pty_modem_lines.so" mono 002_GSMGPI/src/GSM_GPI/bin/Debug/net48/GSM_GPI.exe
