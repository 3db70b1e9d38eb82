# Starts the SQL Server stand-in on a fresh data folder (.out/sqldata) and stops it when the calling
# script exits; exports OBREDEX_SQL, the connection string (without a database) of the stand-in.
# Sourced by build-and-test.sh and run-example.sh after the solution is built.
port=${OBREDEX_SQL_PORT:-14330}
rm -rf .out/sqldata && mkdir -p .out/sqldata
dotnet stubs/SqlServer/bin/Debug/net10.0/SqlServer.dll "$port" "$PWD/.out/sqldata" > .out/sqlserver.log 2>&1 &
sqlserver_pid=$!
trap 'kill $sqlserver_pid 2>/dev/null' EXIT
for _ in $(seq 100); do grep -q listening .out/sqlserver.log && break; sleep 0.2; done
grep -q listening .out/sqlserver.log || { cat .out/sqlserver.log; exit 1; }
export OBREDEX_SQL="Data Source=127.0.0.1,$port;User ID=sa;Password=sa"
