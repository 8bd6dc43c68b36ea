#!/usr/bin/env bash
# Starts the program (Camere) from bin/ with what it needs from stubs/: builds it if needed,
# starts the SQL Server stand-in on the port of ConnectionString in settings.xml (data in
# bin/Dalvidor.db, a new file gets the schema), adds a Demo camera row when there is none, then
# opens Form1 (under xvfb-run when there is no DISPLAY). The web server listens on HttpIP:HttpPort.
set -euo pipefail
cd "$(dirname "$0")"
[ -f bin/Camere.exe ] && [ -f bin/SqlServer.exe ] ||
  { dotnet build Camere/Camere.vbproj && dotnet build stubs/SqlServer/SqlServer.csproj; }
cd bin
export MONO_IOMAP=all
porta=$(sed -n 's/.*Data Source=[^,<]*,\([0-9]*\).*/\1/p' settings.xml)
mono SqlServer.exe "$porta" Dalvidor.db & sql=$!
trap 'kill $sql 2>/dev/null || true' EXIT
until (echo > "/dev/tcp/127.0.0.1/$porta") 2>/dev/null; do sleep 0.2; done
csharp -r:System.Data.dll -r:System.Xml.Linq.dll -e '
var c = new System.Data.SqlClient.SqlConnection(System.Xml.Linq.XDocument.Load("settings.xml").Descendants("ConnectionString").First().Value);
c.Open();
var q = new System.Data.SqlClient.SqlCommand("SELECT COUNT(*) FROM CAMERA_CONFIGURATION WHERE PRODUCT_ID LIKE @p", c);
var p = q.Parameters.AddWithValue("@p", "demo%");
if ((int)q.ExecuteScalar() == 0) {
  var i = new System.Data.SqlClient.SqlCommand("INSERT INTO CAMERA_CONFIGURATION (CAMERA_NAME, PRODUCT_ID, TipoConnessione, Zona_ID, ZoneAssoc, AreeAssoc, DurataRec, inCiclico) VALUES (@n, @p, 1, -1, 0, 0, 30, 1)", c);
  i.Parameters.AddWithValue("@n", "Demo"); i.Parameters.AddWithValue("@p", "Demo"); i.ExecuteNonQuery();
}
var r = new System.Data.SqlClient.SqlCommand("SELECT CAMERA_ID, CAMERA_NAME, PRODUCT_ID FROM CAMERA_CONFIGURATION", c).ExecuteReader();
while (r.Read()) Console.WriteLine("camera " + r[0] + ": " + r[1] + " (" + r[2] + ")");'
echo "web server: http://$(sed -n 's/.*<HttpIP>\(.*\)<\/HttpIP>.*/\1/p' settings.xml):$(sed -n 's/.*<HttpPort>\(.*\)<\/HttpPort>.*/\1/p' settings.xml)/"
if [ -n "${DISPLAY:-}" ]; then mono Camere.exe; else xvfb-run -a mono Camere.exe; fi
