#!/bin/bash
# Installs the Debian packages CronoWEB needs when any is missing.
PKGS="curl mono-complete mariadb-server nginx-light mono-fastcgi-server4 poppler-utils"
MISSING=$(for p in $PKGS; do dpkg -s "$p" >/dev/null 2>&1 || echo "$p"; done)
if [ -n "$MISSING" ]; then
  apt-get update -q && DEBIAN_FRONTEND=noninteractive apt-get install -y -q $MISSING
fi
