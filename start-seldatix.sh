#!/usr/bin/env bash
# Starts Seldatix. First creates its database where the program looks for it
# (CommonApplicationData\Torlelio\Seldatix\Data\seldatix.mdb, /usr/share/... under Mono) from the
# shipped schema when it is missing. The file is SQLite, read through stubs/JetOleDb.
set -euo pipefail
cd "$(dirname "$0")"
db=/usr/share/Torlelio/Seldatix/Data/seldatix.mdb
if [ ! -f "$db" ]; then
	mkdir -p "$(dirname "$db")"
	sqlite3 "$db.new" < 007_TorlelioSeldatix/src/Database/seldatix.sql
	mv "$db.new" "$db"
fi
dotnet build Seldatix.slnx
cd 007_TorlelioSeldatix/src/bin/Debug/net48
MONO_IOMAP=all exec mono Seldatix.exe "$@"
