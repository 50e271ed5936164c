#!/usr/bin/env bash
# Starts the site as ./start does, puts rows into mediaplayer and checks view.aspx over HTTP.
cd "$(dirname "$0")" || exit 1
export PORT=${PORT:-8090}
log=$(mktemp)
setsid ./start >"$log" 2>&1 &
site=$!
trap 'kill -- -$site 2>/dev/null; while pgrep -g $site >/dev/null; do sleep 1; done; rm -f "$log"' EXIT
for i in $(seq 300); do kill -0 $site 2>/dev/null || break; curl -sf "http://localhost:$PORT/view.aspx" >/dev/null && break; sleep 1; done
mysql pos -e "REPLACE INTO mediaplayer VALUES (901,'clip.wmv'),(902,'MOVIE.AVI'),(903,'a&b.mpeg'),(904,NULL),(905,'x.mpg')"
pass=0 fail=0
check() {
    local name=$1 page
    page=$(curl -s "http://localhost:$PORT/view.aspx$2")
    shift 2
    for want; do
        grep -qF -- "$want" <<<"$page" || { echo "FAIL $name: no $want"; fail=$((fail + 1)); return; }
    done
    pass=$((pass + 1))
}
check wmv '?mediaID=901' '<div id="MediaFileName">ชื่อไฟล์ : clip.wmv</div>' 'type="video/x-ms-wmv"' 'data="/mediafiles/clip.wmv"'
check 'upper-case AVI' '?mediaID=902' 'type="video/x-msvideo"'
check 'mpeg, name encoded' '?mediaID=903' 'ชื่อไฟล์ : a&amp;b.mpeg' 'type="video/mpeg"' 'value="/mediafiles/a&amp;b.mpeg"'
check 'other extension' '?mediaID=905' '<object type="" '
check 'NULL file name' '?mediaID=904' '<div id="MediaFileName"></div>' '<div id="mediaplayer"></div>'
check 'no mediaID' '' '<div id="MediaFileName"></div>' '<div id="mediaplayer"></div>'
mysql pos -e "DELETE FROM mediaplayer WHERE mediaid BETWEEN 901 AND 905"
[ $fail -gt 0 ] && cat "$log"
echo "$pass passed, $fail failed"
exit $((fail > 0))
