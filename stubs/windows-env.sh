# Stand-in for the Windows host: makes Windows' own folder tree under a folder and exports the
# variables Windows defines for it, which SpecialFolders falls back to where Mono has no path.
# Usage: source stubs/windows-env.sh [folder]   (default: a new temporary folder; an argument
# that starts with "-" is taken as none, since a sourced file sees its caller's arguments).
case "${1:-}" in ""|-*) WINDOWS_ROOT=$(mktemp -d) ;; *) WINDOWS_ROOT=$(mkdir -p "$1" && cd "$1" && pwd) ;; esac
export WINDOWS_ROOT
export windir="$WINDOWS_ROOT/Windows" SystemRoot="$WINDOWS_ROOT/Windows"
export ProgramFiles="$WINDOWS_ROOT/Program Files" CommonProgramFiles="$WINDOWS_ROOT/Program Files/Common Files"
export ProgramData="$WINDOWS_ROOT/ProgramData" ALLUSERSPROFILE="$WINDOWS_ROOT/ProgramData"
export USERPROFILE="$WINDOWS_ROOT/Users/${USER:-$(id -un)}" PUBLIC="$WINDOWS_ROOT/Users/Public"
export APPDATA="$USERPROFILE/AppData/Roaming"
mkdir -p "$windir/System32" "$CommonProgramFiles" \
    "$APPDATA/Microsoft/Windows/Start Menu/Programs/Startup" \
    "$ProgramData/Microsoft/Windows/Start Menu/Programs/Startup" \
    "$USERPROFILE/Desktop" "$USERPROFILE/Documents" "$PUBLIC/Desktop" "$PUBLIC/Documents"
