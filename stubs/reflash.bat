#!/bin/sh
# Stand-in for the board's flashing script, which is outside code: it flashes nothing and only
# records in reflash.log, beside it, that the program ran it.
echo "reflash.bat ran $(date '+%F %T')" >> reflash.log
