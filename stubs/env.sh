# Settings the stand-ins need at run time (sourced by test.sh, run.sh and .ci/run):
# backslash paths under Mono, and the ODBC driver registration of stubs/odbc.
stubs_dir=$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)
export MONO_IOMAP=all
# The suite was written for the Italian locale: dates day first, decimal comma.
export LANG=it_IT.UTF-8
export ODBCSYSINI="$stubs_dir/odbc"
