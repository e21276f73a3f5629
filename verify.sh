#!/usr/bin/env bash
# Builds every part and runs all tests, installing what is missing and starting what the tests
# need (Xvfb when there is no DISPLAY).
set -eo pipefail
cd "$(dirname "$0")"
bash scripts/install.sh
# Without a display, the whole run goes under Xvfb (xvfb-run waits until it is ready).
if [ -z "$DISPLAY" ]; then
  mkdir -p .run
  exec xvfb-run -a -e .run/xvfb.log -s "-screen 0 1280x1024x24" bash "$PWD/verify.sh"
fi
dotnet build All.slnx
top=$PWD run=$PWD/.run/test
source scripts/services.sh
export PATH=$top/stubs/bin:$PATH
# The programs reach the stand-ins through a private hosts file, SydaNo's tests run under a
# workstation name shorter than the typing desks' DDSDRVnn, and EmailAgent joins its paths with
# backslashes (MONO_IOMAP); one test host at a time opens the display.
unshare -mu sh -c "mount --bind '$top/stubs/hosts' /etc/hosts && hostname DESK1 && status=0 &&
  for p in tests/*/*proj; do
    case \$p in *EmailAgent*) export MONO_IOMAP=all ;; *) unset MONO_IOMAP ;; esac
    dotnet test \"\$p\" --no-build || status=1
  done; exit \$status"
