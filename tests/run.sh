#!/usr/bin/env bash
# Builds everything (the program folder in out/, the tests in testbin/), starts the FTP and SSH
# servers that the plugin tests use on 127.0.0.1, and runs the tests under Xvfb. Needs root for
# the SSH test user.
set -u
cd "$(dirname "$0")/.."
root=$PWD
gcc -shared -fPIC -O2 -o stubs/user32/libuser32.so stubs/user32/user32.c -lX11 -lpthread || exit 1
dotnet build EasyScreenshot.slnx -nologo -v q || exit 1

work=$(mktemp -d)
chmod 755 "$work"
mkdir -p "$work/ftp" "$work/config"
/usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 2121 -w -d "$work/ftp" -u esn -P esnpass >"$work/ftp.log" 2>&1 &
ftp=$!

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
kill "$ftp" "$(cat "$work/sshd.pid")" 2>/dev/null
exit $rc
