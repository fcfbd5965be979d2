#!/usr/bin/env bash
# The project's commands: ./run.sh test | db | web | admin | vk  (see README.md)
set -eu
cd "$(dirname "$0")"
ROOT=$PWD
RUN=$ROOT/.run
mkdir -p "$RUN"
set -a; . ./settings.conf; set +a
export MONO_IOMAP=all
PROJECTS="001_ClientBank/src/ClientBank.vbproj 002_W3ADMIN/src/W3ADMIN.vbproj 003_W3VK/src/W3VK.vbproj tests/Tests.vbproj"

build() {
  for p in $PROJECTS; do dotnet build "$p" -nologo -v q -clp:ErrorsOnly; done
}

run_tests() {
  build
  # start what the tests need (each start is idempotent)
  db || echo "db: see the messages above" >&2
  web
  # the desktop programs' tests run on a virtual display of their own
  unset DISPLAY; VK_DISPLAY=:99; display >/dev/null
  local runner; runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48)/xunit.console.exe
  local rc=0
  rm -f "$RUN/results.xml"
  mono "$runner" tests/bin/Tests.dll -noappdomain -parallel none -xml "$RUN/results.xml" || rc=$?
  # the plain closing line: N passed, N failed
  [ -f "$RUN/results.xml" ] || { echo "the test runner wrote no results" >&2; return 1; }
  sed -n 's/.*<assembly .* passed="\([0-9]*\)" failed="\([0-9]*\)".*/\1 passed, \2 failed/p' "$RUN/results.xml"
  return $rc
}

# The database: MariaDB (started if not running), the database and its account from settings.conf, db/ loaded,
# and the SQL Server stand-in (stubs/SqlServer) on 127.0.0.1:SQL_PORT, (re)started when not running or rebuilt.
db() {
  if ! mysqladmin -uroot ping >/dev/null 2>&1; then
    service mariadb start >/dev/null 2>&1 || (setsid nohup mysqld_safe >/dev/null 2>&1 </dev/null &)
    for _ in $(seq 60); do mysqladmin -uroot ping >/dev/null 2>&1 && break; sleep 1; done
  fi
  mysql -uroot <<SQL
CREATE DATABASE IF NOT EXISTS \`$DB_NAME\` CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
CREATE USER IF NOT EXISTS '$DB_USER'@'127.0.0.1' IDENTIFIED BY '$DB_PASSWORD';
CREATE USER IF NOT EXISTS '$DB_USER'@'localhost' IDENTIFIED BY '$DB_PASSWORD';
ALTER USER '$DB_USER'@'127.0.0.1' IDENTIFIED BY '$DB_PASSWORD';
ALTER USER '$DB_USER'@'localhost' IDENTIFIED BY '$DB_PASSWORD';
GRANT ALL PRIVILEGES ON \`$DB_NAME\`.* TO '$DB_USER'@'127.0.0.1';
GRANT ALL PRIVILEGES ON \`$DB_NAME\`.* TO '$DB_USER'@'localhost';
SQL
  local f failed=0
  for f in db/tables.sql db/procs/*.sql; do
    [ -f "$f" ] || continue
    mysql -uroot --default-character-set=utf8mb4 "$DB_NAME" <"$f" || { echo "db: loading $f failed" >&2; failed=1; }
  done
  local stub=stubs/SqlServer dll=stubs/SqlServer/bin/SqlServer.dll pid
  dotnet build "$stub/SqlServer.vbproj" -nologo -v q -clp:ErrorsOnly >"$RUN/sqlserver-build.log" || { cat "$RUN/sqlserver-build.log"; return 1; }
  pid=$(cat "$RUN/sqlserver.pid" 2>/dev/null || true)
  if [ -n "$pid" ] && grep -qs SqlServer.dll "/proc/$pid/cmdline" && [ "$dll" -nt "$RUN/sqlserver.pid" ]; then
    kill "$pid"; sleep 1
  fi
  if ! listening "$SQL_PORT"; then
    setsid nohup dotnet "$dll" >"$RUN/sqlserver.log" 2>&1 </dev/null &
    echo $! >"$RUN/sqlserver.pid"
    for _ in $(seq 30); do listening "$SQL_PORT" && break; sleep 1; done
  fi
  listening "$SQL_PORT" || { echo "the SQL Server stand-in does not answer: see $RUN/sqlserver.log" >&2; return 1; }
  echo "database: $DB_NAME on MariaDB, SQL Server stand-in on 127.0.0.1:$SQL_PORT"
  return $failed
}

# The site: fastcgi-mono-server4 (stubs/ first on PATH for vbnc) behind nginx on 127.0.0.1:WEB_PORT, if not running.
listening() { (exec 3<>"/dev/tcp/127.0.0.1/$1") 2>/dev/null; }
site_answers() (
  exec 3<>"/dev/tcp/127.0.0.1/$WEB_PORT" || exit 1
  printf 'GET /main.aspx HTTP/1.0\r\nHost: 127.0.0.1\r\nUser-Agent: MSIE\r\n\r\n' >&3
  read -r -t 120 line <&3 && [[ $line == *" 200 "* ]]
) 2>/dev/null
web() {
  local site=$ROOT/001_ClientBank/src
  if [ ! -f "$site/bin/ClientBank.dll" ] || [ -n "$(find "$site" -maxdepth 1 -name '*.vb*' -newer "$site/bin/ClientBank.dll")" ]; then
    dotnet build "$site/ClientBank.vbproj" -nologo -v q -clp:ErrorsOnly
  fi
  if ! listening "$FCGI_PORT"; then
    PATH=$ROOT/stubs:$PATH setsid nohup fastcgi-mono-server4 /applications=/:"$site" \
      /socket=tcp:127.0.0.1:"$FCGI_PORT" >"$RUN/fastcgi.log" 2>&1 </dev/null &
    echo $! >"$RUN/fastcgi.pid"
  fi
  if ! listening "$WEB_PORT"; then
    mkdir -p "$RUN/nginx-tmp"
    sed "s|@RUN@|$RUN|g; s|@WEB_PORT@|$WEB_PORT|g; s|@FCGI_PORT@|$FCGI_PORT|g; s|@SITE@|$site|g" \
      001_ClientBank/host/nginx.conf >"$RUN/nginx.conf"
    nginx -c "$RUN/nginx.conf" -p "$RUN" -e "$RUN/nginx-error.log"
  fi
  # the first request compiles main.aspx (through stubs/vbnc): wait for it
  for _ in $(seq 90); do
    if site_answers; then echo "site: http://127.0.0.1:$WEB_PORT/main.aspx"; return 0; fi
    sleep 2
  done
  echo "the site does not answer: see $RUN/fastcgi.log and $RUN/nginx-error.log" >&2; return 1
}

# The desktop programs keep their settings in BCCAS.INI in the Windows directory: WINDIR (a folder of .run) gets one
# whose [CONNECTION] points at the SQL Server stand-in, unless it is there already.
windir() {
  export WINDIR=$RUN/windir
  mkdir -p "$WINDIR"
  [ -f "$WINDIR/BCCAS.INI" ] || printf '[CONNECTION]\r\nSQLServerName=127.0.0.1,%s\r\nDataBaseName=%s\r\nUserTmp_ID=%s\r\nUserTmp_PW=%s\r\n' \
    "$SQL_PORT" "$DB_NAME" "$DB_USER" "$DB_PASSWORD" >"$WINDIR/BCCAS.INI"
}
# A display for the desktop programs: the one given in DISPLAY, else a virtual one (Xvfb).
display() {
  [ -n "${DISPLAY:-}" ] && return 0
  export DISPLAY=${VK_DISPLAY:-:91}
  local n=${DISPLAY#:} pid
  # a lock and socket left by an X server that no longer runs would hide the display: start one afresh then
  pid=$(tr -d ' ' 2>/dev/null <"/tmp/.X$n-lock" || true)
  if [ -z "$pid" ] || ! grep -qs '^X' "/proc/$pid/comm"; then
    rm -f "/tmp/.X$n-lock" "/tmp/.X11-unix/X$n"
    setsid nohup Xvfb "$DISPLAY" -screen 0 1280x1024x24 >"$RUN/xvfb.log" 2>&1 </dev/null &
    for _ in $(seq 50); do [ -S "/tmp/.X11-unix/X$n" ] && break; sleep 0.2; done
  fi
  echo "display: $DISPLAY (virtual)"
}
# Russian typed into the desktop programs needs the ru_RU.UTF-8 locale (Debian's locales package): made when missing.
russian() {
  locale -a | grep -qix 'ru_RU\.utf-\?8' || localedef -i ru_RU -f UTF-8 ru_RU.UTF-8 ||
    echo "ru_RU.UTF-8 is missing: install Debian's locales package (README)" >&2
}
# W3ADMIN: sign in as a desktop user of role ADMIN (table USERS; README).
admin() {
  dotnet build 002_W3ADMIN/src/W3ADMIN.vbproj -nologo -v q -clp:ErrorsOnly
  db && windir && display && russian
  LANG=ru_RU.UTF-8 LC_CTYPE=C.UTF-8 mono 002_W3ADMIN/src/bin/W3ADMIN.exe
}
# W3VK: sign in as a desktop user of role USER; the start ends at the program key check (README).
vk() {
  dotnet build 003_W3VK/src/W3VK.vbproj -nologo -v q -clp:ErrorsOnly
  db && windir && display && russian
  LANG=ru_RU.UTF-8 LC_CTYPE=C.UTF-8 mono 003_W3VK/src/bin/W3VK.exe
}

case "${1:-}" in
  test) run_tests ;;
  db) db ;;
  web) web ;;
  admin) admin ;;
  vk) vk ;;
  *) echo "usage: ./run.sh test|db|web|admin|vk"; exit 2 ;;
esac
