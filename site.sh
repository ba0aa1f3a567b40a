#!/usr/bin/env bash
# Builds the site and serves it on 127.0.0.1 with Mono's FastCGI server behind nginx.
#   ./site.sh start   serves src/ at http://127.0.0.1:8080 until stopped (Ctrl-C)
#   ./site.sh test    serves a copy of src/ with a fresh database on port 8180 and runs the tests on it
set -eu
cd "$(dirname "$0")"
export PATH="$PWD/stubs:$PATH" MONO_IOMAP=all
dotnet build src/Admin.vbproj -nologo -v q

# serve FOLDER PORT: nginx on PORT, the FastCGI server on PORT + 1; both end with this script.
serve() {
    local site run
    site=$(cd "$1" && pwd)
    run=$(mktemp -d)
    [ -f "$site/App_Data/lspro.db" ] || sqlite3 "$site/App_Data/lspro.db" < "$site/App_Data/schema.sql"
    trap 'kill $(jobs -p) 2>/dev/null' EXIT
    fastcgi-mono-server4 /applications=/:"$site" /socket=tcp:127.0.0.1:$(($2 + 1)) > "$run/mono.log" 2>&1 &
    cat > "$run/nginx.conf" <<EOF
daemon off;
pid nginx.pid;
error_log error.log;
events {}
http {
    access_log off;
    server {
        listen 127.0.0.1:$2;
        client_max_body_size 10m;
        location = / { return 302 /Default.aspx; }
        location / {
            root $site;
            include /etc/nginx/fastcgi_params;
            fastcgi_param PATH_INFO "";
            fastcgi_param SCRIPT_FILENAME \$document_root\$fastcgi_script_name;
            fastcgi_pass 127.0.0.1:$(($2 + 1));
        }
    }
}
EOF
    nginx -p "$run" -c "$run/nginx.conf" &
    # The first answer also compiles the sign-in page.
    for _ in $(seq 120); do
        curl -sf -o /dev/null "http://127.0.0.1:$2/Default.aspx" && return
        sleep 1
    done
    echo "The site did not answer; see $run/mono.log" >&2
    exit 1
}

case "${1:-}" in
    start)
        serve src 8080
        echo "Serving http://127.0.0.1:8080 (Ctrl-C stops)"
        wait ;;
    test)
        copy=$(mktemp -d)
        cp -r src "$copy/site"
        rm -rf "$copy/site/obj" "$copy/site/App_Data/lspro.db"
        serve "$copy/site" 8180
        SITE_URL=http://127.0.0.1:8180/ SITE_DB="$copy/site/App_Data/lspro.db" dotnet test tests -nologo ;;
    *)
        echo "usage: $0 start|test" >&2
        exit 2 ;;
esac
