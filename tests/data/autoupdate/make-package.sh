#!/usr/bin/env bash
# Writes GenericUpdate/Generic2.ZIP (the generic update package the test source serves) from
# package/: ReleaseNotes_2.txt, which the updater moves into the program folder, and update.mdb,
# made with sqlite3 from package/update.sql.
set -euo pipefail
cd "$(dirname "$0")"
tmp=$(mktemp -d)
sqlite3 -bail "$tmp/update.mdb" ".read package/update.sql"
cp package/ReleaseNotes_2.txt "$tmp/"
rm -f GenericUpdate/Generic2.ZIP
(cd "$tmp" && zip -q -X -9 "$OLDPWD/GenericUpdate/Generic2.ZIP" ReleaseNotes_2.txt update.mdb)
rm -r "$tmp"
