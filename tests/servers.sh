#!/usr/bin/env bash
# Starts the local test servers (idempotent): FTP 127.0.0.1:2121 and 127.0.0.1:21, SFTP 127.0.0.1:2222 (user meldetest / meldepass),
# SMTP 127.0.0.1:25 (mails printed to /tmp/meldemex-smtp.log), FTP proxy 127.0.0.1:2100 (ftp-proxy, USER user@host[:port]). The FTP root is /tmp/meldemex-ftp.
up() { (echo > /dev/tcp/127.0.0.1/$1) 2>/dev/null; }
wait_up() { for _ in $(seq 50); do up $1 && return 0; sleep 0.2; done; echo "server on port $1 did not start" >&2; }
mkdir -p /tmp/meldemex-ftp
for port in 2121 21; do # 21: the quick-connect bar takes port 21 (or none) for FTP
if ! up $port; then
  # pyftpdlib 1.5.7 keeps a session's finished active (PORT) connector and closes it at the next PORT, unregistering
  # the fd that another session's socket may have taken since: that session is never read again. Drop it once connected.
  nohup /usr/bin/python3 -c 'import pyftpdlib.handlers as h, pyftpdlib.__main__ as m
c = h.ActiveDTP.handle_connect
def connected(self): c(self); self.cmd_channel._dtp_connector = None
h.ActiveDTP.handle_connect = connected
m.main()' -i 127.0.0.1 -p $port -w -d /tmp/meldemex-ftp -u meldetest -P meldepass > /tmp/meldemex-ftp-$port.log 2>&1 &
  wait_up $port
fi
done
if ! up 2222; then
  id meldetest >/dev/null 2>&1 || useradd -m -s /bin/bash meldetest
  echo 'meldetest:meldepass' | chpasswd
  mkdir -p /tmp/meldemex-sshd /run/sshd
  [ -f /tmp/meldemex-sshd/host_key ] || ssh-keygen -q -t ed25519 -N '' -f /tmp/meldemex-sshd/host_key
  printf '%s\n' 'ListenAddress 127.0.0.1' 'Port 2222' 'HostKey /tmp/meldemex-sshd/host_key' 'UsePAM no' \
    'PasswordAuthentication yes' 'Subsystem sftp internal-sftp' 'PidFile /tmp/meldemex-sshd/pid' > /tmp/meldemex-sshd/config
  /usr/sbin/sshd -f /tmp/meldemex-sshd/config
  wait_up 2222
fi
if ! up 25; then
  nohup /usr/bin/python3 -u -m aiosmtpd -n -l 127.0.0.1:25 > /tmp/meldemex-smtp.log 2>&1 &
  wait_up 25
fi
if ! up 2100; then
  mkdir -p /tmp/meldemex-ftpproxy
  printf '%s\n' '[-Global-]' 'ServerType standalone' 'Listen 127.0.0.1' 'Port 2100' 'DestinationAddress 127.0.0.1' 'DestinationPort 2121' \
    'AllowMagicUser yes' 'PidFile /tmp/meldemex-ftpproxy/pid' 'LogDestination /tmp/meldemex-ftpproxy/log' > /tmp/meldemex-ftpproxy/conf
  /usr/sbin/ftp-proxy -d -f /tmp/meldemex-ftpproxy/conf
  wait_up 2100
fi
