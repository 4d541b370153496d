#!/bin/sh
# ./site.sh install | test | start
set -e
cd "$(dirname "$0")"
build() {
    npm install --no-audit --no-fund
    mkdir -p src/App_JScript && cp node_modules/jquery/dist/jquery.min.js src/App_JScript/jquery-1.12.4.min.js
    dotnet build src/App.vbproj
}
up() {
    [ -f src/App_Data/hosts.db ] || sqlite3 src/App_Data/hosts.db < src/App_Data/schema.sql
    PATH="$PWD/stubs:$PATH" fastcgi-mono-server4 --applications=/:"$PWD/src" --socket=tcp:127.0.0.1:9000 & mono=$!
    nginx -p "$PWD" -c nginx.conf -g 'daemon off;' & web=$!
    trap 'kill $mono $web' EXIT
}
case "$1" in
install) apt-get update && apt-get install -y mono-complete mono-fastcgi-server4 nginx-light sqlite3 && build ;;
test) build && up && dotnet test tests ;;
start) up && wait ;;
esac
