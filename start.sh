#!/usr/bin/env bash
# Starts the program the way its users do, on the stand-in game folder stubs/game (builds it first if needed).
set -e
cd "$(dirname "$0")"
[ -f src/bin/Debug/net48/XRB.exe ] || dotnet build src/XRB.vbproj -nologo -v q
csharp -r:Microsoft.VisualBasic.dll -e "Microsoft.VisualBasic.Interaction.SaveSetting(\"XRB\", \"Folders\", \"GamePath\", \"$PWD/stubs/game\");"
export MONO_IOMAP=all LC_ALL=ru_RU.UTF-8
if [ -z "$DISPLAY" ]; then
    exec xvfb-run -a -s "-screen 0 1280x1024x24" mono src/bin/Debug/net48/XRB.exe "$@"
fi
exec mono src/bin/Debug/net48/XRB.exe "$@"
