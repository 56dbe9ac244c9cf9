#!/usr/bin/env bash
# Starts on 127.0.0.1 what the program and its tests need: MariaDB on port 3307 (database rculog,
# the accounts of the code's connection strings, the DeleteOldRecords procedure), an FTP server on
# port 2121 (user rcu, password rcu, root $RCU_SERVERS/ftp; files over 16 KB fail, so that a failed
# upload can be seen) and Xvfb on display :99.
# The code's host names logdb.example and nas-server.example are mapped to 127.0.0.1 in /etc/hosts.
set -e
D=${RCU_SERVERS:-/tmp/rculog-servers}
mkdir -p "$D/ftp"
for h in logdb.example nas-server.example; do
    grep -q " $h\$" /etc/hosts || echo "127.0.0.1 $h" >> /etc/hosts
done

SQL="mariadb --no-defaults -uroot --socket=$D/mysqld.sock"
if ! mariadb-admin --no-defaults -uroot --socket="$D/mysqld.sock" ping >/dev/null 2>&1; then
    [ -d "$D/data" ] || mariadb-install-db --no-defaults --user=root --datadir="$D/data" \
        --auth-root-authentication-method=normal --skip-test-db >"$D/install.log" 2>&1
    mariadbd --no-defaults --user=root --datadir="$D/data" --socket="$D/mysqld.sock" --pid-file="$D/mysqld.pid" \
        --port=3307 --bind-address=127.0.0.1 --character-set-server=utf8mb4 >"$D/mysqld.log" 2>&1 &
    for i in $(seq 60); do
        mariadb-admin --no-defaults -uroot --socket="$D/mysqld.sock" ping >/dev/null 2>&1 && break
        sleep 0.5
    done
fi
$SQL <<'SQL'
CREATE DATABASE IF NOT EXISTS rculog CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'log_user'@'%' IDENTIFIED BY '<password>';
CREATE USER IF NOT EXISTS '<DB_USER>'@'%' IDENTIFIED BY '<DB_PASSWORD>';
GRANT ALL ON rculog.* TO 'log_user'@'%';
GRANT ALL ON rculog.* TO '<DB_USER>'@'%';
SQL
$SQL < "$(dirname "$0")/../src/DeleteOldRecords.sql"

if ! (exec 3<>/dev/tcp/127.0.0.1/2121) 2>/dev/null; then
    (ulimit -f 16; exec /usr/bin/python3 -m pyftpdlib -i 127.0.0.1 -p 2121 -w -d "$D/ftp" -u rcu -P rcu >"$D/ftp.log" 2>&1) &
    for i in $(seq 40); do (exec 3<>/dev/tcp/127.0.0.1/2121) 2>/dev/null && break; sleep 0.25; done
fi

# A display left behind by an ended Xvfb keeps its socket file: only a live connection counts.
x_up() { python3 -c "import socket; socket.socket(socket.AF_UNIX).connect('/tmp/.X11-unix/X99')" 2>/dev/null; }
if ! x_up; then
    rm -f /tmp/.X11-unix/X99 /tmp/.X99-lock
    Xvfb :99 -screen 0 1280x800x24 -noreset >"$D/xvfb.log" 2>&1 &
    for i in $(seq 40); do x_up && break; sleep 0.25; done
    x_up || { cat "$D/xvfb.log"; exit 1; }
fi
echo "servers ready (MariaDB 127.0.0.1:3307, FTP 127.0.0.1:2121, DISPLAY=:99)"
