#!/usr/bin/env bash
# Starts Caixa with its stand-ins: ./start.sh [empresa usuario]
# On first use lays out the data folder (CAIXA_DADOS, default ./dados): the program, the databases made from
# src/Schema, estoque.ini and the fiscal monitor stand-in's folder.
set -e
cd "$(dirname "$0")"
D=$(realpath -m "${CAIXA_DADOS:-dados}")
W=$(echo "$D" | tr / '\\')
mkdir -p "$D"
dotnet build src/Caixa.vbproj -nologo -v q -o "$D" >/dev/null
dotnet build stubs/ACBrMonitor/ACBrMonitor.vbproj -nologo -v q -o "$D/ACBrMonitor" >/dev/null
dotnet build stubs/compactarpasta/compactarpasta.vbproj -nologo -v q -o "$D/compactarpasta" >/dev/null
cp "$D/compactarpasta/compactarpasta.exe" "$D/compactarpasta.ex"
dotnet build stubs/Relatorios_Caixa/Relatorios_Caixa.vbproj -nologo -v q -o "$D/Relatorios_Caixa" >/dev/null
cp "$D/Relatorios_Caixa/Relatorios_Caixa.exe" "$D/"
# the title reads the date of caixa.exe (Linux names are case-sensitive): a hard link keeps Caixa.exe's own time
ln -f "$D/Caixa.exe" "$D/caixa.exe"
for b in Empresa Loja SAT NFe01; do
  [ -f "$D/$b.mdb" ] || sqlite3 "$D/$b.mdb" < "src/Schema/$b.sql"
done
sqlite3 "$D/Empresa.mdb" "update empresa set bancodedados = '$W\\Loja.mdb' where bancodedados = 'Loja.mdb'"
# the monitor folder with forward slashes: Mono's Shell doesn't map a path made only of backslashes
[ -f "$D/estoque.ini" ] || printf '[caixa]\r\nPathAcBrNfeMonitor=%s/ACBrMonitor\r\n[NotaFiscal]\r\nPathAcBrNfeMonitor=%s/ACBrMonitor\r\n' "$D" "$D" > "$D/estoque.ini"
export LANG=pt_BR.UTF-8 MONO_IOMAP=all
dotnet build stubs/smtp/smtp.vbproj -nologo -v q -o "$D/smtp" >/dev/null
grep -q smtplw.com.br /etc/hosts || echo "127.0.0.1 smtplw.com.br" >> /etc/hosts
pgrep -f "$D/smtp/smtp.exe" >/dev/null || (cd "$D/smtp" && mono "$D/smtp/smtp.exe" "$D/emails" >/dev/null 2>&1 &)
for i in $(seq 40); do [ -f ~/.config/smtp-caixa/smtp.pfx ] && break; sleep 0.5; done
cert-sync --user ~/.config/smtp-caixa/smtp.crt >/dev/null
pgrep -f "$D/ACBrMonitor/ACBrMonitor.exe" >/dev/null || (cd "$D/ACBrMonitor" && mono "$D/ACBrMonitor/ACBrMonitor.exe" &)
cd "$D" && exec mono Caixa.exe "${1:-1}" "${2:-1}"
