#!/usr/bin/env bash
# Starts one program with the stand-ins and sample data it needs:  ./start.sh EmailAgent|SydaNo
set -eo pipefail
cd "$(dirname "$0")"
top=$PWD
bash scripts/install.sh
dotnet build All.slnx
run=$top/.run
mkdir -p "$run/EmailSource"
case "$1" in
  EmailAgent)
    [ -d "$run/Mailbox" ] || cp -r 001_EmailAgent/sample/Mailbox "$run/"
    export OUTLOOK_MAILBOX=$run/Mailbox MONO_IOMAP=all
    cd "$run" && mono "$top/001_EmailAgent/src/bin/Debug/net48/EmailAgent.exe" ;;
  SydaNo)
    source scripts/services.sh
    mkdir -p "$run/LocalTemp" "$run/SRDocs" "$run/SignOff/"{BigHand,DPS,Advanced,Crescendo,Winscribe}
    cp -r 004_SydaNo/data/Templates "$run/"
    export PATH=$top/stubs/bin:$PATH
    # A private hosts file points the mail hosts at the stand-ins; the main screen derives the
    # workstation's share from its name, here a typing desk's DDSDRVnn.
    cd "$run" && unshare -mu sh -c "mount --bind '$top/stubs/hosts' /etc/hosts && hostname DDSDRV01 && mono '$top/004_SydaNo/src/bin/Debug/net48/SydaNo.exe'" ;;
  005|006)
    # The GraphAPIEmailer example of that part sends one mail with one attachment.
    source scripts/services.sh
    echo "Example attachment" >"$run/example.txt"
    unshare -m sh -c "mount --bind '$top/stubs/hosts' /etc/hosts && mono '$top/$1_GraphAPIEmailer/example/bin/Debug/net48/Example.exe' helpdesk@raltetia.example someone@client.test '$run/example.txt'"
    ls "$MAIL_OUT" ;;
  *) echo "usage: $0 EmailAgent|SydaNo|005|006" >&2; exit 2 ;;
esac
