# What the program needs from stubs/ at run time; sourced by start.sh and test.sh.
export MONO_IOMAP=all
export ODBCSYSINI="$PWD/stubs/TextDriver"
