create database if not exists mycs;
create table if not exists mycs.account (name text, password text, superpass text, VIP int, netbar_ip text, reg_date text);
create user if not exists mycs@localhost identified by 'mycs';
grant all on mycs.* to mycs@localhost;
