#!/usr/bin/env bash
# Starts the stand-ins of stubs/ that are not running yet, then runs the given command beside them:
# the credential store library on LD_LIBRARY_PATH, MONO_IOMAP=all, the host API stand-in on
# 127.0.0.1:8088, the online services stand-in on 127.0.0.1:443 (its host names mapped in /etc/hosts,
# its certificate authority trusted by Mono), the IRC server ngircd on 127.0.0.1:6667, and Xvfb on
# a free display (xvfb-run -a) where no display is set.
set -e
here=$(cd "$(dirname "$0")" && pwd)
mkdir -p "$here/bin"
[ "$here/bin/libadvapi32.so" -nt "$here/advapi32.c" ] || gcc -shared -fPIC -o "$here/bin/libadvapi32.so" "$here/advapi32.c"
export LD_LIBRARY_PATH="$here/bin${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}" MONO_IOMAP=all
[ -n "$DISPLAY" ] || set -- xvfb-run -a -s "-screen 0 1280x900x24" "$@"
curl -s -o /dev/null http://127.0.0.1:8088/API/ || { python3 "$here/host.py" 8088 >/dev/null 2>&1 & sleep 1; }
hosts=$(python3 -c "import sys; sys.path.insert(0, '$here'); import services; print(' '.join(services.HOSTS))")
grep -q "^127.0.0.1 $hosts\$" /etc/hosts || echo "127.0.0.1 $hosts" >> /etc/hosts
if [ ! -f "$here/bin/server.crt" ] || [ "$here/services.py" -nt "$here/bin/server.crt" ]; then
  openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=calneRel stand-in CA $(date +%s%N)" -keyout "$here/bin/ca.key" -out "$here/bin/ca.crt" 2>/dev/null
  cert-sync --quiet --user "$here/bin/ca.crt"
  openssl req -newkey rsa:2048 -nodes -subj "/CN=services stand-in" -keyout "$here/bin/server.key" -out "$here/bin/server.csr" 2>/dev/null
  printf 'subjectAltName=%s\n' "$(for h in $hosts; do printf 'DNS:%s,' "$h"; done | sed 's/,$//')" > "$here/bin/san.ext"
  openssl x509 -req -in "$here/bin/server.csr" -CA "$here/bin/ca.crt" -CAkey "$here/bin/ca.key" -CAcreateserial -days 3650 -extfile "$here/bin/san.ext" -out "$here/bin/server.crt" 2>/dev/null
  pkill -f "$here/services.py" || true
fi
(exec 3<>/dev/tcp/127.0.0.1/6667) 2>/dev/null || ngircd -f "$here/ngircd.conf"
curl -s -o /dev/null --cacert "$here/bin/ca.crt" https://media.demo.example/x.png || { python3 "$here/services.py" "$here/bin/server.crt" "$here/bin/server.key" >/dev/null 2>&1 & sleep 1; }
"$@"
