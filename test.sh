# Starts the site through start.sh and checks the upload over HTTP.
cd "$(dirname "$0")"
url=http://127.0.0.1:8080/guardaimagen.ashx
setsid sh start.sh > start.log 2>&1 &
trap 'kill -- -$!' EXIT
for i in $(seq 120); do curl -sfo /dev/null $url && break; sleep 1; done
passed=0 failed=0
check() { if [ "$2" = "$3" ]; then passed=$((passed+1)); else failed=$((failed+1)); echo "FAIL $1: got $2" | head -c 300; echo; fi; }
rm -rf src/images
printf 'GIF89a prueba' > prueba.gif
check upload "$(curl -s -F imagen=@prueba.gif $url)" '{"name":"prueba.gif"}'
printf 'GIF89a otra' > otra.gif
name=$(curl -s -F 'imagen=@otra.gif;filename=prueba.gif' $url | sed 's/.*"name":"\(.*\)".*/\1/')
cmp -s otra.gif "src/images/$name"; check renamed $? 0
cmp -s prueba.gif src/images/prueba.gif; check saved $? 0
printf 'texto' > nota.aspx
check notimage "$(curl -s -o /dev/null -w '%{http_code}' -F imagen=@nota.aspx $url)" 400
check nofile "$(curl -s -X POST $url)" ''
rm prueba.gif otra.gif nota.aspx
echo "$passed passed, $failed failed"
[ $failed = 0 ]
