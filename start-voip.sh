#!/usr/bin/env bash
# Starts VALTAREN under Xvfb with the VoIP phone stand-in on 127.0.0.1:23; its folders are under
# $VOIP_ROOT (/tmp/valtaren) and syslog is read on port $SYSLOG_PORT (5514).
set -eu
cd "$(dirname "$0")"
.ci/install
dotnet build 001_VALTAREN/src/VALTAREN.vbproj -nologo -v q
root=${VOIP_ROOT:-/tmp/valtaren}
mkdir -p "$root/jobs" "$root/TMA/Archive" "$root/TMA/Error" "$root/XMLIn"
reg=~/.mono/registry/CurrentUser/software/sydavex/gtctms
mkdir -p "$reg"
cat > "$reg/values.xml" <<XML
<values>
<value name="VOIPXMLOUTPath" type="string">$root/jobs</value>
<value name="XMLDrive" type="string">$root</value>
<value name="TMAparent" type="string">TMA</value>
<value name="XMLArchive" type="string">Archive</value>
<value name="XMLError" type="string">Error</value>
<value name="XMLIn" type="string">$root/XMLIn</value>
<value name="SysLogPort" type="string">${SYSLOG_PORT:-5514}</value>
</values>
XML
python3 stubs/voip_phone.py --transcript stubs/voip_phone_transcript.txt &
trap 'kill $!' EXIT
sleep 1
MONO_IOMAP=all xvfb-run -a mono 001_VALTAREN/src/bin/Debug/net48/VALTAREN.exe
