#!/bin/sh
# Registers the Excel stand-in: makes HKEY_CLASSES_ROOT\Excel.Application exist in Mono's
# registry (a folder per key), where frmWinCCAuditChild.IsExcelInstalled looks for it.
mkdir -p "${MONO_REGISTRY_PATH:-/etc/mono/registry}/ClassesRoot/excel.application"
