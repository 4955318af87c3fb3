#!/bin/sh
# Stand-in for .NET Framework's installutil.exe (a Windows host program, not to be had here).
# It installs nothing: it records how it was called, one line per call with its arguments,
# in installutil.log in the current folder. RunAdmin's Shell() runs the file whose literal name
# is C:\Windows\Microsoft.NET\Framework\v4.0.30319\installutil.exe in the current folder, so a run
# lays this script there under that name (executable).
printf '%s\n' "$*" >> installutil.log
# installutil takes a while to run; RunAdmin lists the running processes right after starting it,
# and Mono reads each process's name only then, so a stand-in that had already ended would fail it.
sleep 2
