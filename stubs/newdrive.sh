#!/bin/bash
# Prepara un drive di prova: copia il modello stubs/drive nella cartella data (che sarà svuotata),
# scrive quella cartella come Drive dei programmi in GestioneUtenti.mdb, registra il drive sotto
# HKLM\SOFTWARE\AUTOSETUPINFO_UNIF\InstalledProcInfo\Utenti nel registro di Mono (MONO_REGISTRY_PATH)
# e mette gli assembly costruiti degli stand-in dove i lavori li cercano.
# Uso: stubs/newdrive.sh CARTELLA   (dopo "dotnet build SDImport.sln")
set -e
[ -n "$1" ] || { echo "uso: $0 CARTELLA" >&2; exit 2; }
: "${MONO_REGISTRY_PATH:?MONO_REGISTRY_PATH deve indicare la cartella del registro di Mono}"
here=$(cd "$(dirname "$0")" && pwd)
rm -rf "$1"
mkdir -p "$1"
drive=$(cd "$1" && pwd)
cp -r "$here/drive/." "$drive/"
sed -i "s#%DRIVE%#$drive#g" "$drive/EVOL-STD/UTENTI/GestioneUtenti.mdb"

# Il registro di Mono tiene ogni chiave in una cartella, con il nome in minuscolo
mkdir -p "$MONO_REGISTRY_PATH/LocalMachine/software/autosetupinfo_unif/installedprocinfo/utenti/$(basename "$drive" | tr 'A-Z' 'a-z')"

# Assembly degli stand-in, con il framework stand-in che caricano
bin=bin/Debug/net48
copia() { [ -d "$here/$1/$bin" ] && mkdir -p "$2" && cp "$here/$1/$bin/"*.dll "$2/" || true; }
copia Its.Anagrafica.Base.Doap_ImportDati "$drive/EVOL-STD/ANAGRAFICA/_Assembly"
copia Its.Immobili.Base.Pres_Import "$drive/EVOL-STD/IMMOBILI/_Assembly"
if [ -f "$here/ItsConvSrv/$bin/ItsConvSrv.exe" ]; then
  for n in 740 750 760; do
    mkdir -p "$drive/EVOL-STD/Evol/GestImport$n"
    cp "$here/ItsConvSrv/$bin/ItsConvSrv.exe" "$drive/EVOL-STD/Evol/GestImport$n/ItsConvSrv$n.exe"
  done
fi
echo "$drive"
