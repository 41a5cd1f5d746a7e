#!/bin/sh
# Builds every project in order, then runs every test assembly under Mono with the xunit console runner.
# Usage: ./build.sh          (build and test)
set -e
cd "$(dirname "$0")"
export MONO_IOMAP=all
PROJECTS="
WhitelistCloud/src/WhitelistCloudProxy.csproj
WhitelistCloudService/src/WhitelistCloudService.csproj
stubs/ServiceProcess/ServiceProcess.csproj
WhitelistCloud/src/App.vbproj
"
TESTS="
WhitelistCloudService/tests/ServiceTests/ServiceTests.csproj
WhitelistCloudService/tests/VBTests/VBTests.vbproj
WhitelistCloud/tests/ClientTests/ClientTests.vbproj
"
for p in $PROJECTS $TESTS; do
  dotnet build "$p" -c Release -nologo -v:q -clp:ErrorsOnly
done
RUNNER="$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
status=0
for t in $TESTS; do
  dll="$(dirname "$t")/bin/Release/$(basename "$t" | sed 's/\.[a-z]*proj$//').dll"
  display=""  # the client's window needs an X display
  case "$t" in WhitelistCloud/*) display="xvfb-run -a" ;; esac
  $display mono "$RUNNER" "$dll" -noshadow -parallel none || status=1
done
exit $status
