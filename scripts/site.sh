#!/bin/bash
# Assembles the git-ignored site/ that the site's server serves (ARCHITECTURE.md, "The web site"): web/'s own files
# (Web.config, Global.asax, SysInitVal.ini, static files; not the projects), every part's markup and
# settings files (.ini, .xml; NNN_part/src/<path> is published as site/<path>), and bin/ with the built assemblies of the web
# projects and the native stand-ins beside them (start_site puts bin/ on LD_LIBRARY_PATH for Mono).
set -eu
ROOT=$(cd "$(dirname "$0")/.." && pwd)
SITE=$ROOT/site
publish() { # publish FOLDER: copies the files that find lists on stdin, under FOLDER, to the same path in site/
    while IFS= read -r f; do
        mkdir -p "$SITE/$(dirname "$f")"
        cp "$1/$f" "$SITE/$f"
    done
}
rm -rf "$SITE"
mkdir -p "$SITE/bin"
# GARRAVEX.ICO.GetCreat writes the file-type icons it makes (GetIcon) into this folder.
mkdir -p "$SITE/Resources/images/Suffix"
(cd "$ROOT/web" && find . \( -path ./bin -o -path ./obj \) -prune -o -type f ! -name '*.vbproj' ! -name '*.csproj' ! -name '*.vb' ! -name '*.cs' -print) | publish "$ROOT/web"
for src in "$ROOT"/[0-9][0-9][0-9]_*/src; do
    (cd "$src" && find . \( -name bin -o -name obj \) -prune -o -type f \( -iname '*.aspx' -o -iname '*.ascx' \
        -o -iname '*.asmx' -o -iname '*.ashx' -o -iname '*.asax' -o -iname '*.master' -o -iname '*.ini' -o -iname '*.xml' \) -print) | publish "$src"
done
shopt -s nullglob
for f in "$ROOT"/web/bin/*/Debug/net48/*.{dll,pdb,so,dll.config}; do
    cp "$f" "$SITE/bin/"
done
[ -f "$SITE/bin/Web.dll" ] || { echo "site.sh: build first (dotnet build Enterprise.sln)" >&2; exit 1; }
