#!/bin/bash
# A throwaway Active Directory domain (Samba, CORP.EXAMPLE on 127.0.0.1:389) for running and
# testing the program. Provisions it in a temporary folder, seeds deleted objects, runs the
# command given as arguments with the machine's domain name corp.example (which resolves to
# 127.0.0.1), then stops Samba, removes the folder and exits with the command's exit code.
# Run as root: bash stubs/samba-domain.sh COMMAND [ARGS...]
# The command gets the logon in NORREDEX_LDAP_USER and NORREDEX_LDAP_PASSWORD.
set -eu
[ $# -gt 0 ] || { echo "usage: $0 COMMAND [ARGS...]" >&2; exit 2; }
! (exec 3<>/dev/tcp/127.0.0.1/389) 2>/dev/null || { echo "port 389 is taken" >&2; exit 1; }
D=$(mktemp -d /tmp/samba-domain.XXXXXX)
SPID=
cleanup() {
  if [ -n "$SPID" ]; then kill "$SPID" 2>/dev/null; wait "$SPID" 2>/dev/null || true; fi
  rm -rf "$D"
}
trap cleanup EXIT
trap 'exit 130' INT TERM
die() { echo "samba-domain: $*" >&2; exit 1; }

U=Administrator@corp.example B=DC=corp,DC=example
PW="Nd7-$(head -c 18 /dev/urandom | base64 | tr -d '/+=')"
samba-tool domain provision --realm=CORP.EXAMPLE --domain=CORP --server-role=dc \
  --dns-backend=NONE --adminpass="$PW" --targetdir="$D" --option="interfaces=lo" \
  --option="bind interfaces only=yes" >"$D/provision.log" 2>&1 || { cat "$D/provision.log"; die "provision failed"; }
# Only the LDAP server (no DNS server, no forwarding); simple binds without TLS; logs and pid here.
sed -i -e '/^\s*\(server services\|log file\) =/d' -e "s|^\[global\]|[global]\n\
\tserver services = ldap\n\tldap server require strong auth = no\n\tlog file = $D/log.%m\n\
\tpid directory = $D\n\tncalrpc dir = $D/ncalrpc\n\twinbindd socket directory = $D/wb|" "$D/etc/smb.conf"
samba -s "$D/etc/smb.conf" -F -M single >"$D/samba.log" 2>&1 &
SPID=$!
A=(-H ldap://127.0.0.1 -x -D "$U" -w "$PW")
for i in $(seq 150); do
  ldapsearch "${A[@]}" -b "" -s base dn >/dev/null 2>&1 && break
  kill -0 "$SPID" 2>/dev/null || { cat "$D/samba.log"; die "samba stopped"; }
  [ "$i" -lt 150 ] || die "samba does not answer on 127.0.0.1:389"; sleep 0.2
done

BL="CN=2026-01-01T00:00:00-00:00{6A1B2C3D-0000-4000-8000-00000000000"
{
  # PC3's name holds characters that an LDAP filter must escape.
  for c in PC1 PC2 "PC3 (old)*" PRINTHOST; do
    printf 'dn: CN=%s,CN=Computers,%s\nobjectClass: computer\nsAMAccountName: %s$\nuserAccountControl: 4096\n\n' "$c" $B "${c%% *}"
  done
  for u in jsmith mjones; do printf 'dn: CN=%s,CN=Users,%s\nobjectClass: user\nsAMAccountName: %s\n\n' $u $B $u; done
  for g in Accounting Marketing; do printf 'dn: CN=%s,CN=Users,%s\nobjectClass: group\nsAMAccountName: %s\n\n' $g $B $g; done
  for n in 1 2; do
    printf 'dn: %s%s},CN=PRINTHOST,CN=Computers,%s\nobjectClass: msFVE-RecoveryInformation\n' "$BL" $n $B
    printf 'msFVE-RecoveryGuid:: %s\nmsFVE-RecoveryPassword: 1234%s2-' "$(head -c 16 /dev/urandom | base64)" $n
    echo '111111-222222-333333-444444-555555-666666-777777'; echo
  done
  cat <<EOF
dn: CN=Printer1,CN=PRINTHOST,CN=Computers,$B
objectClass: printQueue
printerName: Printer1
serverName: printhost.corp.example
shortServerName: PRINTHOST
uNCName: \\\\printhost.corp.example\\Printer1
versionNumber: 4

dn: OU=Archive,$B
objectClass: organizationalUnit

dn: OU=Sales,$B
objectClass: organizationalUnit

dn: CN=salesuser,OU=Sales,$B
objectClass: user
sAMAccountName: salesuser
EOF
} >"$D/seed.ldif"
ldapadd "${A[@]}" -f "$D/seed.ldif" >/dev/null || die "seeding failed"
ldapdelete "${A[@]}" CN={PC1,PC2,"PC3 (old)*"},CN=Computers,$B CN={jsmith,mjones,Accounting,Marketing},CN=Users,$B \
  "CN=Printer1,CN=PRINTHOST,CN=Computers,$B" "${BL}1},CN=PRINTHOST,CN=Computers,$B" \
  "${BL}2},CN=PRINTHOST,CN=Computers,$B" "OU=Archive,$B" || die "deleting failed"
# Tree delete: Sales and salesuser become tombstones together.
ldapdelete "${A[@]}" -e '!1.2.840.113556.1.4.805' "OU=Sales,$B" || die "tree delete failed"
ldapsearch -LLL -o ldif-wrap=no "${A[@]}" -b "CN=Deleted Objects,$B" -E '!1.2.840.113556.1.4.417' \
  '(sAMAccountName=salesuser)' lastKnownParent | grep -q "^lastKnownParent: OU=Sales\\\\0ADEL:.*,CN=Deleted Objects,$B\$" \
  || die "salesuser's lastKnownParent is not the deleted OU"

{ cat /etc/hosts; echo "127.0.0.1 corp.example"; } >"$D/hosts"
export NORREDEX_LDAP_USER="$U" NORREDEX_LDAP_PASSWORD="$PW"
set +e
unshare --uts --mount /bin/sh -c 'domainname corp.example && mount --bind "$0" /etc/hosts && exec "$@"' "$D/hosts" "$@"
exit $?
