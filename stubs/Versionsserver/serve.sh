#!/bin/sh
# Stand-in for the program's web server, which cannot be had here: serves this folder, with
# version.txt holding the newest version number, on 127.0.0.1:8000, the web address that
# Zalvetix uses when Zalvetix.ini names no other.
cd "$(dirname "$0")" && exec python3 -m http.server --bind 127.0.0.1 8000
