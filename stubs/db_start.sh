#!/usr/bin/env bash
# 代替: スイートの Oracle サーバーの代わりに、Debian の PostgreSQL を 127.0.0.1:5432 で起動する。
# ロール h0591mha と、引数のデータベース（既定 h0591mha）がなければ作り、db/schema.sql を読み込む。
# 第２引数 sample で stubs/sample.sql（マスタ見本）も読む。既存のデータベースは --fresh で作り直す。
set -euo pipefail
cd "$(dirname "$0")/.."
DB=${1:-h0591mha}
MODE=${2:-sample}
VER=$(ls /usr/lib/postgresql | sort -n | tail -1)
export PATH=/usr/lib/postgresql/$VER/bin:$PATH
pg_lsclusters -h | grep -q "^$VER main" || pg_createcluster "$VER" main >/dev/null
pg_lsclusters -h | grep -q "^$VER main .* online" || pg_ctlcluster "$VER" main start
psql_pg() { su postgres -c "psql -v ON_ERROR_STOP=1 -qtA $*"; }
psql_pg "-c \"select 1 from pg_roles where rolname='h0591mha'\"" | grep -q 1 ||
    psql_pg "-c \"create role h0591mha login password 'h0591mha'\""
if [ "${3:-}" = "--fresh" ]; then psql_pg "-c 'drop database if exists $DB'"; fi
if ! psql_pg "-c \"select 1 from pg_database where datname='$DB'\"" | grep -q 1; then
    psql_pg "-c 'create database $DB owner h0591mha'"
    export PGPASSWORD=h0591mha
    psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U h0591mha -d "$DB" -f db/schema.sql
    [ "$MODE" = sample ] && psql -q -v ON_ERROR_STOP=1 -h 127.0.0.1 -U h0591mha -d "$DB" -f stubs/sample.sql
fi
exit 0
