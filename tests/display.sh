# Sourced by tests/run.sh and start.sh: gives a display with a window manager (without one no form
# is activated). An existing $DISPLAY is used as it is; otherwise Xvfb and matchbox are started and
# stopped again when the script exits.
if [ -z "${DISPLAY:-}" ]; then
  exec 3< <(Xvfb -displayfd 1 -screen 0 1280x1024x24 -nolisten tcp 2>/dev/null)
  xvfb=$!
  read -r n <&3
  export DISPLAY=":$n"
  matchbox-window-manager -use_titlebar yes >/dev/null 2>&1 &
  wm=$!
  trap 'kill $wm $xvfb 2>/dev/null || true' EXIT
  sleep 1
fi
export MONO_IOMAP=all
