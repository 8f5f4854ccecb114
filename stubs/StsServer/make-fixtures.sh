#!/usr/bin/env bash
# Stands in for the content repository of the STS content server: builds a test repository of released
# contents per schema (a folder per content: its files, their .sig signatures, the certificate and release.xml with
# language, status kind, status, tags and release time), signed with a self-made certificate (openssl), cabinets made with gcab,
# hotfix cabs Authenticode-signed with osslsigncode. The Licenses schema gets nothing (the server always refuses it).
# Usage: make-fixtures.sh <dir>   -> <dir>/repository (schema server + FTP root), <dir>/keys
set -euo pipefail
out=$(realpath -m "${1:?usage: make-fixtures.sh <dir>}")
repo="$out/repository"; keys="$out/keys"; work="$out/work"
rm -rf "$repo" "$work"; mkdir -p "$repo" "$keys" "$work"

# Schema ids (Telbetra.STS.Shared.SchemaId), folder names without braces.
UPDATES=${STS_UPDATES:-6f1b2c3d-0001-4a5b-8c9d-0e1f2a3b4c01}
HOTFIXES=${STS_HOTFIXES:-6f1b2c3d-0002-4a5b-8c9d-0e1f2a3b4c02}
PREREQUISITES=${STS_PREREQUISITES:-6f1b2c3d-0004-4a5b-8c9d-0e1f2a3b4c04}
ECONTROL=${STS_ECONTROL:-6f1b2c3d-0003-4a5b-8c9d-0e1f2a3b4c03}
MESSAGING=04a9c15a-5275-488d-8796-23321ea62a5f
PRODUCT=${STS_PRODUCT_VERSION:-1.0.0.0}

if [ ! -f "$keys/k.pem" ]; then
  # A name of its own: Mono's trust store files a certificate under its subject's hash, so a second key named alike
  # would replace the first one's entry and then be removed with it by cert-sync on a machine that trusted the first.
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -keyout "$keys/k.pem" -out "$keys/c.pem" -subj "/CN=sts-test-$(date +%s%N)" 2>/dev/null
  openssl x509 -in "$keys/c.pem" -outform DER -out "$keys/c.cer"
fi

# content <schema> <contentId> <lcid> <kind Version|PatchVersion|DateTime> <status> <tags (comma list or "")> <files...>
content() {
  local schema=$1 id=$2 lcid=$3 kind=$4 status=$5 tags=$6; shift 6
  local dir="$repo/$schema/$id"; mkdir -p "$dir"
  cp "$keys/c.cer" "$dir/$id.cer"
  for f in "$@"; do
    cp "$f" "$dir/"
    openssl dgst -sha1 -sign "$keys/k.pem" -out "$dir/$(basename "$f").sig" "$f"
  done
  cat > "$dir/release.xml" <<EOF
<release language="$lcid" kind="$kind" status="$status" tags="$tags" released="${released:-$(date -u +%Y-%m-%dT%H:%M:%SZ)}" />
EOF
}

cab() { local cabfile=$1; shift; (cd "$work" && gcab -c -z "$cabfile" "$@"); }

cd "$work"
echo "<html><body><h1>Telbetra 9.0</h1><p>Update notes.</p></body></html>" > readme.htm
echo "setup data 9.0" > setup.txt
cab Telbetra_9_0_0.kpr readme.htm setup.txt
echo "setup data 8.5" > setup85.txt
cab Telbetra_8_5_0.kpr setup85.txt
echo "runtime prerequisites" > prereq.txt
cab prerequisites.cab prereq.txt
echo "hotfix file" > fix.txt
cab hotfix_unsigned.cab fix.txt
osslsigncode sign -certs "$keys/c.pem" -key "$keys/k.pem" -in hotfix_unsigned.cab -out Telbetra_Fix_1.cab >/dev/null
echo "econtrol table" > table_0007
cab econtrol_0007.cab table_0007
echo "<html><body><h1>Mitteilung</h1><p>Neue Inhalte sind verfuegbar.</p></body></html>" > index.htm
cab message.cab index.htm

content "$UPDATES" 6f1d2c3b-0001-4a00-8000-000000000090 127 Version 9.0.0.0 "" Telbetra_9_0_0.kpr
content "$UPDATES" 6f1d2c3b-0001-4a00-8000-000000000085 127 Version 8.5.0.0 "" Telbetra_8_5_0.kpr
content "$PREREQUISITES" 6f1d2c3b-0002-4a00-8000-000000000001 127 Version 9.0.0.0 "" prerequisites.cab
content "$PREREQUISITES" 6f1d2c3b-0002-4a00-8000-000000000090 127 Version 9.0.0.0 6f1d2c3b-0001-4a00-8000-000000000090 prerequisites.cab
content "$HOTFIXES" 6f1d2c3b-0003-4a00-8000-000000000001 127 PatchVersion "$PRODUCT-1" "" Telbetra_Fix_1.cab
content "$ECONTROL" 6f1d2c3b-0004-4a00-8000-000000000001 127 PatchVersion "$PRODUCT-1" "" econtrol_0007.cab
content "$MESSAGING" 6f1d2c3b-0005-4a00-8000-000000000001 1031 DateTime "$(date -u +%Y-%m-%dT%H:%M:%SZ)" "" message.cab
# A message released 120 days ago: the client deletes it on the next check after downloading it (older than 90 days).
old=$(date -u -d '120 days ago' +%Y-%m-%dT%H:%M:%SZ)
released=$old content "$MESSAGING" 6f1d2c3b-0005-4a00-8000-000000000002 1031 DateTime "$old" "" message.cab
rm -rf "$work"
echo "repository: $repo"
