set -e
apt-get update
apt-get install -y mariadb-server odbc-mariadb libodbc2 mono-devel nginx-light
grep -qs 'MySQL ODBC 3.51 Driver' /etc/odbcinst.ini || printf '[MySQL ODBC 3.51 Driver]\nDriver=%s\n' $(find /usr/lib -name libmaodbc.so) >> /etc/odbcinst.ini
service mariadb start
mysql < src/account.sql
pkill nginx || :
nginx -c "$PWD/stubs/adr.conf"
