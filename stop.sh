#!/bin/bash
# Stops what start.sh started.
for p in nginx fastcgi sqlserver; do
  [ -f /tmp/actdatasearch/$p.pid ] && kill "$(cat /tmp/actdatasearch/$p.pid)" 2>/dev/null
done
true
