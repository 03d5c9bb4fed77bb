#!/bin/sh
# Stand-in serial ports: "start" makes /dev/ttyUSB0 and /dev/ttyUSB1, two pseudo-terminals linked
# to each other by socat, which SerialPort.GetPortNames lists; "stop" removes them. Their modem
# lines need libserial.so (serial.c) preloaded into Mono. Run as root.
pidfile=/tmp/ton2-serial-ports.pid
case "$1" in
start)
  [ -e /dev/ttyUSB0 ] && [ -e /dev/ttyUSB1 ] && exit 0
  rm -f /dev/ttyUSB0 /dev/ttyUSB1
  socat pty,raw,echo=0,link=/dev/ttyUSB0 pty,raw,echo=0,link=/dev/ttyUSB1 >/dev/null 2>&1 &
  echo $! > $pidfile
  for i in 1 2 3 4 5 6 7 8 9 10; do
    [ -e /dev/ttyUSB0 ] && [ -e /dev/ttyUSB1 ] && exit 0
    sleep 0.5
  done
  echo "serial-ports.sh: socat made no ports" >&2
  exit 1
  ;;
stop)
  [ -f $pidfile ] && kill "$(cat $pidfile)" 2>/dev/null
  rm -f $pidfile /dev/ttyUSB0 /dev/ttyUSB1
  ;;
*)
  echo "usage: $0 start|stop" >&2
  exit 2
  ;;
esac
