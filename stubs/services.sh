# Starts what the program needs, under the folder given as argument: the drive stand-in
# (drive.py, files in data/, mounted on drive/), the central FTP server (Debian's pyftpdlib on
# 127.0.0.1:2121, user and password "caixa" as in src/MisterChefNet.ini, files in ftp/) and the
# franchise web service stand-in (Stubs.exe on 127.0.0.1:8085, the sample's store account, reports
# in xml/). Source it:
# it exports ECN_DATA, ECN_DRIVE, ECN_FTP and ECN_XML and stops them all when the calling script ends.
ECN=$1
here=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
mkdir -p "$ECN/data" "$ECN/drive" "$ECN/ftp" "$ECN/xml"
fusermount -uz "$ECN/drive" 2>/dev/null
/usr/bin/python3 "$here/drive.py" "$ECN/data" "$ECN/drive" > "$ECN/drive.log" 2>&1 &
pids=$!
/usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 2121 -d "$ECN/ftp" -u caixa -P caixa -w > "$ECN/ftp.log" 2>&1 &
pids="$pids $!"
mono "$here/bin/Debug/net48/Stubs.exe" 8085 "$ECN/xml" Store0012 senha12 > "$ECN/xml.log" 2>&1 &
pids="$pids $!"
trap 'kill $pids 2>/dev/null; fusermount -uz "$ECN/drive" 2>/dev/null' EXIT
for i in $(seq 100); do
  mountpoint -q "$ECN/drive" && (: > /dev/tcp/127.0.0.1/2121) 2>/dev/null && (: > /dev/tcp/127.0.0.1/8085) 2>/dev/null && break
  sleep 0.2
done
export ECN_DATA=$ECN/data ECN_DRIVE=$ECN/drive ECN_FTP=$ECN/ftp ECN_XML=$ECN/xml
