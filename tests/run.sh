#!/usr/bin/env bash
# Builds everything (the program folder in out/, the tests in testbin/), starts the FTP servers (a
# fast and a slow one) and the SSH server that the plugin tests use on 127.0.0.1, and runs the tests
# under Xvfb. Needs root for the SSH test user.
set -u
cd "$(dirname "$0")/.."
root=$PWD
gcc -shared -fPIC -O2 -Wl,-z,nodelete -o stubs/user32/libuser32.so stubs/user32/user32.c -lX11 -lpthread || exit 1
dotnet build EasyScreenshot.slnx -nologo -v q || exit 1

work=$(mktemp -d)
chmod 755 "$work"
mkdir -p "$work/ftp" "$work/config"
/usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 2121 -w -d "$work/ftp" -u esn -P esnpass >"$work/ftp.log" 2>&1 &
ftp=$!
# The same user on a server that reads uploads at 30 kB/s, for a Cancel while it still reads.
/usr/bin/python3 - "$work/ftp" <<'PY' >"$work/slowftp.log" 2>&1 &
import sys
from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler, ThrottledDTPHandler
from pyftpdlib.servers import FTPServer
FTPHandler.authorizer = DummyAuthorizer()
FTPHandler.authorizer.add_user("esn", "esnpass", sys.argv[1], perm="elradfmwMT")
ThrottledDTPHandler.read_limit = 30 * 1024
FTPHandler.dtp_handler = ThrottledDTPHandler
FTPServer(("127.0.0.1", 2122), FTPHandler).serve_forever()
PY
slowftp=$!

id esn >/dev/null 2>&1 || useradd -m -s /bin/sh esn
echo 'esn:esnpass' | chpasswd
home=$(getent passwd esn | cut -d: -f6)
rm -rf "$home/upload" && install -d -o esn "$home/upload" "$home/.ssh"
ssh-keygen -q -t ed25519 -N '' -f "$work/hostkey"
ssh-keygen -q -t ed25519 -N '' -f "$work/userkey"
install -o esn -m 600 "$work/userkey.pub" "$home/.ssh/authorized_keys"
cat >"$work/sshd_config" <<CONF
ListenAddress 127.0.0.1
Port 2222
HostKey $work/hostkey
PidFile $work/sshd.pid
UsePAM no
PasswordAuthentication yes
PubkeyAuthentication yes
Subsystem sftp internal-sftp
CONF
mkdir -p /run/sshd
/usr/sbin/sshd -f "$work/sshd_config" || exit 1

export ESN_WORK=$work ESN_HOME=$home XDG_CONFIG_HOME=$work/config MONO_IOMAP=all
export LD_LIBRARY_PATH=$root/stubs/user32 PATH=$root/stubs:$PATH
xvfb-run -a -s "-screen 0 1280x800x24" mono testbin/nunit3-console.exe --inprocess --noresult --noheader "$@" testbin/Tests.dll
rc=$?
kill "$ftp" "$slowftp" "$(cat "$work/sshd.pid")" 2>/dev/null
exit $rc
