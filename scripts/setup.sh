#!/usr/bin/env bash
# Installs what GUI needs on this machine (Debian packages), starts the local services its jobs
# talk to and sets the environment its runs use. Sourced by test.sh and example.sh.
PKGS="mono-complete xvfb unixodbc libsqliteodbc cups printer-driver-cups-pdf python3-aiosmtpd xdotool x11-apps poppler-utils fonts-wine fontconfig"
if ! dpkg -s $PKGS >/dev/null 2>&1; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $PKGS >/dev/null
fi
export MONO_IOMAP=all
# The forms are drawn for Tahoma; fonts-wine ships one that fontconfig does not see by default.
mkdir -p "$HOME/.local/share/fonts"
ln -sf /usr/share/wine/fonts/tahoma.ttf /usr/share/wine/fonts/tahomabd.ttf "$HOME/.local/share/fonts/"
fc-cache -f "$HOME/.local/share/fonts" >/dev/null
RUN_DIR="$(pwd)/run"
mkdir -p "$RUN_DIR"

# Mail: an SMTP server on loopback that stores each message it receives in the maildir
# SMTP_MAILDIR, its envelope sender and recipients in the headers X-MailFrom and X-RcptTo.
export SMTP_HOST=127.0.0.1 SMTP_PORT=${SMTP_PORT:-8025} SMTP_LOG="$RUN_DIR/smtp.log" SMTP_MAILDIR="$RUN_DIR/mail"
rm -rf "$SMTP_MAILDIR"
/usr/bin/python3 -m aiosmtpd -n -l $SMTP_HOST:$SMTP_PORT -c aiosmtpd.handlers.Mailbox "$SMTP_MAILDIR" >"$SMTP_LOG" 2>&1 &
SMTP_PID=$!
for i in 1 2 3 4 5 6 7 8 9 10; do (exec 3<>/dev/tcp/$SMTP_HOST/$SMTP_PORT) 2>/dev/null && break; sleep 0.5; done

# Printing: cupsd with a PDF queue as the default printer; each job lands as a PDF file.
pgrep -x cupsd >/dev/null || cupsd
for i in 1 2 3 4 5 6 7 8 9 10; do lpstat -r >/dev/null 2>&1 && break; sleep 1; done
lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null
lpoptions -d PDF >/dev/null
# cups-pdf makes its output folder only with its first job; the tests list it before that.
mkdir -p "$HOME/PDF"

# ODBC: a SQLite file with a small table, named by the DSN GUITest.
/usr/bin/python3 - "$RUN_DIR/guitest.db" <<'PY'
import sqlite3, sys
db = sqlite3.connect(sys.argv[1])
db.executescript("DROP TABLE IF EXISTS Article; CREATE TABLE Article (Code TEXT, Label TEXT, Price REAL);"
                 "INSERT INTO Article VALUES ('A1','Apple',1.5),('B2','Banana',0.75),('C3','Cherry',3.0);")
db.commit()
PY
printf '[GUITest]\nDriver=SQLite3\nDatabase=%s\n' "$RUN_DIR/guitest.db" >"$RUN_DIR/odbc.ini"
export ODBCINI="$RUN_DIR/odbc.ini"

# Windows programs the library starts by name (CALC.EXE, Write.exe) are stand-ins in stubs/.
export PATH="$(pwd)/stubs:$PATH"

trap 'kill $SMTP_PID 2>/dev/null || true' EXIT
