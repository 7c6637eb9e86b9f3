#!/usr/bin/env bash
# A plain stand-in for the lighting gateway and its devices: builds the stand-in program
# (Controller.csproj) and the modem-line library (modemlines.c), starts the program behind a
# pseudo-terminal with socat, links the terminal as /dev/ttyUSB<n> where /dev is writable (the
# names Mono's SerialPort.GetPortNames lists), and prints the port's name on standard output.
#
# Usage: stubs/controller/start.sh [options] [stand-in options]
#   --dir DIR     the run's files: pty link, pids, log (default /tmp/jetstream-controller)
#   --log FILE    log of the bytes received and sent (default DIR/controller.log)
#   --save-port   also save the port as JetStream's CommPort setting (read by LoadRegSettings)
#   --build       only build the program and the library
#   --stop        stop the stand-in started with the same --dir
#   --lib         print the library's path (for LD_PRELOAD) and exit
# Stand-in options (--devices LIST, --joined, --no-network, --join-interval MS, --press N:B,
# --report-interval MS, --location LAT,LON,ZONE) go to the program: see
# `mono stubs/controller/bin/Debug/Controller.exe --help`.
# A program that opens the port under Mono needs LD_PRELOAD=<the library> to set RTS/DTR on it.
set -euo pipefail

here="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
exe="$here/bin/Debug/Controller.exe"
lib="$here/bin/libmodemlines.so"
dir=/tmp/jetstream-controller
log=""
save_port=0
action=start
args=()

while [ $# -gt 0 ]; do
    case "$1" in
        --dir) dir="$2"; shift ;;
        --log) log="$2"; shift ;;
        --save-port) save_port=1 ;;
        --build) action=build ;;
        --stop) action=stop ;;
        --lib) action=lib ;;
        *) args+=("$1") ;;
    esac
    shift
done

build() {
    local missing=""
    for tool in dotnet mono gcc socat; do
        command -v "$tool" >/dev/null || missing="$missing $tool"
    done
    if [ -n "$missing" ]; then
        echo "start.sh: missing:$missing (apt-get install socat gcc mono-devel)" >&2
        exit 1
    fi
    if [ ! -f "$exe" ] || [ -n "$(find "$here" -maxdepth 1 \( -name '*.cs' -o -name '*.csproj' \) -newer "$exe")" ]; then
        dotnet build "$here/Controller.csproj" -c Debug -nologo -v q >&2
    fi
    if [ ! -f "$lib" ] || [ "$here/modemlines.c" -nt "$lib" ]; then
        mkdir -p "$(dirname "$lib")"
        gcc -shared -fPIC -O2 -o "$lib" "$here/modemlines.c" -ldl
    fi
}

stop() {
    local pid
    for name in socat controller; do
        if [ -f "$dir/$name.pid" ]; then
            pid="$(cat "$dir/$name.pid")"
            kill "$pid" 2>/dev/null || true
            for _ in $(seq 50); do kill -0 "$pid" 2>/dev/null || break; sleep 0.1; done
            rm -f "$dir/$name.pid"
        fi
    done
    if [ -f "$dir/devlink" ]; then
        rm -f "$(cat "$dir/devlink")"
        rm -f "$dir/devlink"
    fi
}

case "$action" in
    build) build; exit 0 ;;
    lib) echo "$lib"; exit 0 ;;
    stop) stop; exit 0 ;;
esac

build
mkdir -p "$dir"
dir="$(cd "$dir" && pwd)"
[ -n "$log" ] || log="$dir/controller.log"
stop
rm -f "$dir/tty"

# socat splits its EXEC command at spaces and reads ',' and ':' itself, so the command line
# goes into a script of its own.
{
    echo '#!/usr/bin/env bash'
    echo "echo \$\$ > $(printf '%q' "$dir/controller.pid")"
    printf 'exec mono %q --log %q' "$exe" "$log"
    [ ${#args[@]} -eq 0 ] || printf ' %q' "${args[@]}"
    printf ' 2>>%q\n' "$log"
} > "$dir/run.sh"
chmod +x "$dir/run.sh"

setsid socat "pty,raw,echo=0,link=$dir/tty" "EXEC:$dir/run.sh" </dev/null >/dev/null 2>>"$dir/socat.log" &
echo $! > "$dir/socat.pid"
for _ in $(seq 100); do
    [ -e "$dir/tty" ] && break
    sleep 0.1
done
if [ ! -e "$dir/tty" ]; then
    echo "start.sh: socat did not make the pseudo-terminal (see $dir/socat.log)" >&2
    exit 1
fi

port="$dir/tty"
if [ -w /dev ]; then
    for n in $(seq 0 99); do
        if [ ! -e "/dev/ttyUSB$n" ] && [ ! -L "/dev/ttyUSB$n" ]; then
            ln -s "$(readlink -f "$dir/tty")" "/dev/ttyUSB$n"
            echo "/dev/ttyUSB$n" > "$dir/devlink"
            port="/dev/ttyUSB$n"
            break
        fi
    done
else
    echo "start.sh: /dev is not writable, so the port is not among SerialPort.GetPortNames" >&2
fi

if [ "$save_port" = 1 ]; then
    mono "$exe" --save-port "$port"
fi
echo "start.sh: stand-in on $port, log $log; stop with: $0 --dir $dir --stop" >&2
echo "start.sh: run JetStream with LD_PRELOAD=$lib" >&2
echo "$port"
