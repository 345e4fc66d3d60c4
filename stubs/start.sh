#!/usr/bin/env bash
# The start: builds the program, lays out the folder it runs in (its data files live beside the
# .exe) with an empty placeholder for the Microsoft Agent server that the code looks for at
# C:\Windows\Msagent\Agentsvr.exe, and starts it under Mono. Usage: bash stubs/start.sh [run folder]
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
run=$(mkdir -p "${1:-$root/run}" && cd "${1:-$root/run}" && pwd)
dotnet build "$root/src/WindowsApplication1.vbproj" -nologo -v q -c Release -o "$run"
mkdir -p "$run/C:/Windows/Msagent"
touch "$run/C:/Windows/Msagent/Agentsvr.exe"
cd "$run"
MONO_IOMAP=all exec mono WindowsApplication1.exe
