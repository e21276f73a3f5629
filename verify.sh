#!/usr/bin/env bash
# Builds every part and runs all tests, installing what is missing and starting what the tests
# need (Xvfb when there is no DISPLAY).
set -eo pipefail
cd "$(dirname "$0")"
bash scripts/install.sh
export MONO_IOMAP=all
if [ -z "$DISPLAY" ]; then
  mkdir -p .run && rm -f .run/display
  Xvfb -displayfd 3 -screen 0 1280x1024x24 3>.run/display >/dev/null 2>&1 &
  xvfb=$!
  for i in $(seq 50); do [ -s .run/display ] && break; sleep 0.2; done
  export DISPLAY=:$(cat .run/display)
fi
dotnet build All.slnx
top=$PWD run=$PWD/.run/test
source scripts/services.sh
export PATH=$top/stubs/bin:$PATH
# The programs reach the stand-ins through a private hosts file; one test host at a time opens
# the display.
unshare -m sh -c "mount --bind '$top/stubs/hosts' /etc/hosts && status=0 &&
  for p in tests/*/*proj; do dotnet test \"\$p\" --no-build || status=1; done; exit \$status"
