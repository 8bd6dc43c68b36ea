#!/usr/bin/env bash
# Builds the panel client example and the stand-in panel, runs the panel in its own network namespace
# (it binds UDP port 78, like the client), runs the example against it, and cleans up. Needs root.
# From the panel's keypad (its input) it arms the system and sends one command while the example runs.
set -euo pipefail
cd "$(dirname "$0")/../.."
dotnet build examples/EvnoVia/EvnoViaExample.csproj -v q -nologo
dotnet build stubs/CentraleEvnoVia/CentraleEvnoVia.csproj -v q -nologo
INDIRIZZO=$(stubs/CentraleEvnoVia/netns.sh up)
trap 'exec 4>&-; sleep 1; stubs/CentraleEvnoVia/netns.sh down' EXIT
exec 4> >(exec ip netns exec evnovia-centrale mono bin/CentraleEvnoVia.exe Ingresso Soggiorno Garage | sed -u 's/^/[centrale] /')
sleep 1
mono bin/EvnoViaExample.exe "$INDIRIZZO" &
sleep 3
echo "stato 1" >&4
echo "cmd 1 5" >&4
wait $!
