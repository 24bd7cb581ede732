#!/usr/bin/env bash
# Installs what GUI needs on this machine (Debian packages) and sets the environment its runs use.
# Sourced by test.sh and example.sh.
PKGS="mono-complete xvfb"
if ! dpkg -s $PKGS >/dev/null 2>&1; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $PKGS >/dev/null
fi
export MONO_IOMAP=all
