#!/usr/bin/env bash
# Builds the web console (002 code-behind, 004 page classes) and lays it out in site/Console; web/start.sh serves it.
# The site is a precompiled one (PrecompiledApp.config): bin/ holds the page classes, mapped to their paths in
# web.config, and the .compiled files that name global.asax and the theme.
set -euo pipefail
cd "$(dirname "$0")/.."
ROOT=$(pwd)
SITE=${SITE:-$ROOT/site}

layout() {
	dotnet build 004_EvneNoConsoleDialogs/src/EvneNoConsoleDialogs.vbproj -nologo -v q -clp:ErrorsOnly
	rm -rf "$SITE/Console/bin"
	mkdir -p "$SITE/Console/bin" "$SITE/Content"
	cp -r 004_EvneNoConsoleDialogs/site/. "$SITE/Console/"
	# The console reads App_Data/Definitions.xml and serves it as Content/Definitions.xml (DefinitionsUpdateUrl).
	mkdir -p "$SITE/Console/Content"
	cp 004_EvneNoConsoleDialogs/site/App_Data/Definitions.xml "$SITE/Console/Content/"
	mv "$SITE/Console/precompiled/"*.compiled "$SITE/Console/bin/"
	rmdir "$SITE/Console/precompiled"
	cp -r 004_EvneNoConsoleDialogs/src/bin/Debug/. "$SITE/Console/bin/"
	# The pages' markup, at their paths (for reference: the compiled classes serve them).
	cp 004_EvneNoConsoleDialogs/src/ASP/Default.aspx "$SITE/Console/"
	mkdir -p "$SITE/Console/Dialogs" "$SITE/Console/Controls"
	cp 004_EvneNoConsoleDialogs/src/dialogs/*.ascx 004_EvneNoConsoleDialogs/src/TaskSettings.ascx 004_EvneNoConsoleDialogs/src/ASP/AddRoleDialog.ascx "$SITE/Console/Dialogs/"
	cp 004_EvneNoConsoleDialogs/src/Controls/*.ascx "$SITE/Console/Controls/"
}

layout
