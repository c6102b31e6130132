#!/usr/bin/env bash
# Starts the example host: bash scripts/start.sh <dialog> [arguments]
source "$(dirname "$0")/common.sh"
db_exists galmelio_example || create_db galmelio_example example/sample.sql
dotnet build example/Example.vbproj -c Release -nologo -v q
run_gui mono example/bin/Release/net48/Example.exe "$@"
