#!/bin/bash
# Instala lo que falte en una máquina Debian limpia y arranca los servicios que usa el programa:
# MariaDB (esquema src/schema.sql en intranet y Preproduccion, con el usuario de los ajustes) y
# slapd con el directorio de stubs/ldap (sustituto del directorio de la empresa).
set -e
cd "$(dirname "$0")/.."

falta=""
for p in mono-complete xvfb xauth mariadb-server mariadb-client openssl slapd ldap-utils; do
    dpkg -s "$p" >/dev/null 2>&1 || falta="$falta $p"
done
if [ -n "$falta" ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $falta >/dev/null
fi

# El programa se conecta a MariaDB con TLS (SslMode=Required): el servidor lleva un certificado propio.
if [ ! -f /etc/mysql/mariadb.conf.d/60-ssl.cnf ]; then
    mkdir -p /etc/mysql/ssl
    openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=127.0.0.1" \
        -keyout /etc/mysql/ssl/server-key.pem -out /etc/mysql/ssl/server-cert.pem >/dev/null 2>&1
    chown mysql: /etc/mysql/ssl/*.pem
    printf '[mariadbd]\nssl_cert=/etc/mysql/ssl/server-cert.pem\nssl_key=/etc/mysql/ssl/server-key.pem\n' \
        > /etc/mysql/mariadb.conf.d/60-ssl.cnf
    mariadb-admin shutdown >/dev/null 2>&1 || true
fi
if ! mariadb-admin ping >/dev/null 2>&1; then
    service mariadb start >/dev/null 2>&1 || (mysqld_safe >/dev/null 2>&1 &)
    for i in $(seq 1 60); do mariadb-admin ping >/dev/null 2>&1 && break; sleep 1; done
fi
mariadb -e "CREATE DATABASE IF NOT EXISTS intranet; CREATE DATABASE IF NOT EXISTS Preproduccion;
    CREATE USER IF NOT EXISTS 'controlhoras'@'%' IDENTIFIED BY 'controlhoras';
    CREATE USER IF NOT EXISTS 'controlhoras'@'localhost' IDENTIFIED BY 'controlhoras';
    GRANT ALL ON *.* TO 'controlhoras'@'%'; GRANT ALL ON *.* TO 'controlhoras'@'localhost';"
for db in intranet Preproduccion; do
    mariadb "$db" < src/schema.sql
    mariadb "$db" < stubs/ldap/usuarios.sql
done

BASE="dc=empresa-ejemplo,dc=example"
if ! ldapsearch -x -H ldap://127.0.0.1:389/ -b "$BASE" -s base >/dev/null 2>&1; then
    pkill -x slapd >/dev/null 2>&1 || true
    sleep 1
    LDAPDIR=/tmp/controldehoras-ldap
    rm -rf "$LDAPDIR" && mkdir -p "$LDAPDIR/datos"
    sed "s|@DIR@|$LDAPDIR|g" stubs/ldap/slapd.conf > "$LDAPDIR/slapd.conf"
    slapadd -f "$LDAPDIR/slapd.conf" -l stubs/ldap/seed.ldif >/dev/null 2>&1
    slapd -f "$LDAPDIR/slapd.conf" -h ldap://127.0.0.1:389/
    for i in $(seq 1 30); do ldapsearch -x -H ldap://127.0.0.1:389/ -b "$BASE" -s base >/dev/null 2>&1 && break; sleep 1; done
fi
