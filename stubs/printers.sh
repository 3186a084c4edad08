#!/bin/bash
# Stand-in printers: two CUPS queues that print to /dev/null, for running and testing Stampanti
# on a machine without real printers. Starts cupsd when the scheduler isn't answering.
set -e
grep -q '^FileDevice Yes' /etc/cups/cups-files.conf || echo 'FileDevice Yes' >> /etc/cups/cups-files.conf
lpstat -r | grep -q 'is running' || cupsd
until lpstat -r | grep -q 'is running'; do sleep 1; done
lpadmin -p Ufficio -E -v file:///dev/null -m drv:///sample.drv/generpcl.ppd
lpadmin -p Magazzino -E -v file:///dev/null -m drv:///sample.drv/generic.ppd
lpadmin -d Ufficio
