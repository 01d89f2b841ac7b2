#!/usr/bin/env bash
# Runs the player of an install (its launcher, as README starts it) on a 1280x1024 Xvfb screen and
# acts as a person would: opens the first channel, clicks the first video, starts a second copy
# and answers its message, deletes the video (Yes), types an address and Enter, clicks Home, then
# Web. Screenshots and what was seen go to the install folder.
#   player-session.sh INSTALL_ROOT [look]   (look: only start it and take started.png)
# Look waits for the updaters that the player started to end before the screen goes away.
set -u
cd "$1/Lorroria DalriVel"
if [ "${2:-}" = look ]; then
  exec xvfb-run -a -s "-screen 0 1280x1024x24" bash -c '"./Lorroria DalriVel" "Lorroria DalriVel.exe" > ../player.log 2>&1 & sleep 12; import -window root ../started.png; kill $!
    for _ in $(seq 60); do pgrep -f "$PWD/../binex/DalriVelRNA.exe" > /dev/null || break; sleep 1; done'
fi
xvfb-run -a -s "-screen 0 1280x1024x24" bash -c '
  "./Lorroria DalriVel" "Lorroria DalriVel.exe" > ../player.log 2>&1 &
  player=$!
  sleep 12
  import -window root ../started.png
  xdotool mousemove 330 378 click 1; sleep 2
  xdotool mousemove 305 423 click 1; sleep 3
  import -window root ../played.png
  "./Lorroria DalriVel" "Lorroria DalriVel.exe" > ../second.log 2>&1 &
  second=$!
  sleep 8; import -window root ../second.png; xdotool mousemove 640 514 click 1
  for _ in $(seq 20); do kill -0 $second 2> /dev/null || break; sleep 1; done
  kill -0 $second 2> /dev/null && echo "second copy still running" > ../second.txt || echo "second copy exited" > ../second.txt
  xdotool mousemove 436 406 click 1; sleep 3
  import -window root ../delete.png
  xdotool mousemove 594 514 click 1; sleep 3
  xdotool mousemove 648 306 click 1; sleep 1; xdotool type "http://example.test/"; xdotool key Return; sleep 2
  import -window root ../browsed.png
  xdotool mousemove 801 224 click 1; sleep 2
  import -window root ../home.png
  xdotool mousemove 868 224 click 1; sleep 3
  xdotool search --onlyvisible --name "DalriVel Browser" > ../web.txt
  kill $player
'
