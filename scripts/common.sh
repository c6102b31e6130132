# Sourced by test.sh and start.sh: installs the Debian packages the machine lacks, starts
# PostgreSQL with the role that the configurations name, and defines the shared steps.
set -euo pipefail
cd "$(dirname "${BASH_SOURCE[0]}")/.."

need=()
for p in mono-devel libmono-system-windows-forms4.0-cil libmono-system-web4.0-cil xvfb xauth postgresql; do
    dpkg -s "$p" >/dev/null 2>&1 || need+=("$p")
done
if [ ${#need[@]} -gt 0 ]; then
    apt-get update -qq
    DEBIAN_FRONTEND=noninteractive apt-get install -y -qq "${need[@]}" >/dev/null
fi

pg_lsclusters -h | grep -q online || pg_ctlcluster "$(pg_lsclusters -h | awk 'NR == 1 {print $1}')" main start

psql_admin() { runuser -u postgres -- psql -v ON_ERROR_STOP=1 -qAt "$@"; }
psql_admin -c "SELECT 1 FROM pg_roles WHERE rolname = 'galmelio'" | grep -q 1 ||
    psql_admin -c "CREATE ROLE galmelio LOGIN PASSWORD 'galmelio'"

db_exists() { psql_admin -c "SELECT 1 FROM pg_database WHERE datname = '$1'" | grep -q 1; }

# create_db NAME [FILE...]: a new database NAME from the schema, then the files.
create_db() {
    local db=$1
    shift
    psql_admin -c "DROP DATABASE IF EXISTS $db" -c "CREATE DATABASE $db OWNER galmelio"
    for f in galmelio/db/schema.sql "$@"; do
        PGPASSWORD=galmelio psql -h localhost -U galmelio -d "$db" -v ON_ERROR_STOP=1 -q -f "$f"
    done
}

# Windows want an X display: Xvfb where there is none.
run_gui() {
    if [ -n "${DISPLAY:-}" ]; then "$@"; else xvfb-run -a -s "-screen 0 1280x1024x24" "$@"; fi
}
