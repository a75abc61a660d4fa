#!/usr/bin/env bash
# Starts one program of the suite from out/ (build it first with ./test.sh or dotnet build Suite.slnx).
#   ./start.sh NAME [args]     — NAME as listed in README.md
set -u
here="$(cd "$(dirname "$0")" && pwd)"
out="$here/out"
export MONO_IOMAP=all
all=("$@")
name="${1:-}"; shift || true
# A window program runs on the display in DISPLAY, or else in an Xvfb session of its own (xvfb-run).
# A window manager (openbox) manages its windows as a desktop does (a form's Activated fires); on a
# display that has one already it leaves at once.
gui() {
  if [ -z "${DISPLAY:-}" ]; then xvfb-run -a "$here/start.sh" "${all[@]}"; return; fi
  openbox >/dev/null 2>&1 & local wm=$!
  sleep 1
  mono "$@"; local rc=$?
  kill "$wm" 2>/dev/null
  return "$rc"
}
case "$name" in
  # one line per program
  host) gui "$out/SEHost.exe" "$@" ;;
  recordpublish) gui "$out/RecordPublishExample.exe" "$@" ;;
  storage-list) mono "$out/StructuredStorageExample.exe" "$@" ;;
  dotnetexcel) mono "$out/DotNetExcelExample.exe" "$@" ;;
  stdpartsloader) mono "$out/StandardPartsDBLoader.exe" "$@" ;;
  drawingcompare) gui "$out/SEHost.exe" --addin DrawingCompare.dll "$@" ;;
  bridavexprogress) gui "$out/BRIDAVEXProgressExample.exe" "$@" ;;
  bridavex-docs) mono "$out/BRIDAVEXDocsExample.exe" "$@" ;;
  expr) mono "$out/ExprDemo.exe" "$@" ;;
  expr-editor) gui "$out/ExprEditorExample.exe" "$@" ;;
  partcompare-group) mono "$out/PartCompareExample.exe" "$@" ;;
  viewer3d) gui "$out/ViewerControl3dExample.exe" "$@" ;;
  seer-calc) gui "$out/SeerCalcExample.exe" "$@" ;;
  cedmat2semat) mono "$out/CEDmat2SEMat.exe" "$@" ;;
  invmat2semat) gui "$out/INVmat2SEMat.exe" "$@" ;;
  seholepipefrominv) gui "$out/SEHolePipeFromINV.exe" "$@" ;;
  seholexml) mono "$out/SEholeXML.exe" "$@" ;;
  designconfig-api) gui "$out/DesignConfigApiExample.exe" "$@" ;;
  seer) gui "$out/SEHost.exe" --addin SEERStartUp.dll "$@" ;;
  designconfig) gui "$out/SEHost.exe" --addin DesignConfigAddin.dll "$@" ;;
  *) echo "usage: ./start.sh NAME [args]   (see README.md for the names)"; exit 2 ;;
esac
