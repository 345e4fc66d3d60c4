#!/usr/bin/env bash
# The start: builds the program, lays out the folder it runs in (its data files live beside the
# .exe) with an empty placeholder for the Microsoft Agent server that the code looks for at
# C:\Windows\Msagent\Agentsvr.exe, starts the calendar-site stand-in (stubs/CalendarSite) on
# 127.0.0.1, points the calendar addresses in the run folder's config at it, and starts the
# program under Mono; the stand-in stops when the program closes.
# Usage: bash stubs/start.sh [run folder] [data file]   (port: CALENDAR_SITE_PORT, default 8089)
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
run=$(mkdir -p "${1:-$root/run}" && cd "${1:-$root/run}" && pwd)
data=$(realpath "${2:-$root/stubs/CalendarSite/calendar-sample.txt}")
port=${CALENDAR_SITE_PORT:-8089}
dotnet build "$root/src/WindowsApplication1.vbproj" -nologo -v q -c Release -o "$run"
dotnet build "$root/stubs/CalendarSite/CalendarSite.vbproj" -nologo -v q -c Release -o "$run/CalendarSite"
mkdir -p "$run/C:/Windows/Msagent"
touch "$run/C:/Windows/Msagent/Agentsvr.exe"
sed -i -E "s#<value>https?://[^/]+/#<value>http://127.0.0.1:$port/#" "$run/WindowsApplication1.exe.config"
mono "$run/CalendarSite/CalendarSite.exe" "$port" "$data" &
site=$!
trap 'kill $site' EXIT
cd "$run"
MONO_IOMAP=all mono WindowsApplication1.exe
