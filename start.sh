#!/bin/bash
# Starts the site on http://127.0.0.1:8080/ in the foreground, with the SQL Server stand-in on 127.0.0.1,14330
# behind it (data in stubs/data/backoffice.db, made from the schema and the seed when missing).
# Ctrl+C stops both.
set -e
cd "$(dirname "$0")"
dotnet build stubs/SqlServer -nologo -v q
dotnet build src -nologo -v q
export MONO_REGISTRY_PATH="$PWD/stubs/data/registry" MONO_PATH="$PWD/stubs/Xsp/bin" PATH="$PWD/stubs:$PATH"
chave="$MONO_REGISTRY_PATH/LocalMachine/software/backofficevaldeviovending"
mkdir -p "$chave" 'C:\IMG_EPI'
printf '<values>\n<value name="DataSource" type="string">127.0.0.1,14330</value>\n</values>\n' > "$chave/values.xml"
dotnet stubs/SqlServer/bin/SqlServerStandIn.dll stubs/data/backoffice.db 14330 src/App_Data/schema.sql stubs/seed.sql &
trap 'kill $!' EXIT
mono stubs/Xsp/bin/xsp4.exe --address 127.0.0.1 --port 8080 --applications "/:$PWD/src" --nonstop
