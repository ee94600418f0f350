#!/usr/bin/env bash
# Stand-in for the download server that InstalarClass reads (it can't be reached from here):
# python3's http.server hands out the files of a folder on 127.0.0.1, with their Content-Length.
# Use: bash stubs/servidor.sh FOLDER PORT   (then ZENVONOR_LINK=http://127.0.0.1:PORT/)
exec python3 -m http.server --bind 127.0.0.1 --directory "$1" "$2"
