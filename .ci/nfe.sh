# The NF-e environment of start.sh and .ci/test (sourced from them):
# - the company's signing certificate: when Mono's CurrentUser\My store has none for NFE_CNPJ (default 11222333000181,
#   the CNPJ to give the company in Tabelas → Cadastra Empresa), a self-signed test certificate "CN=EMPRESA TESTE:<CNPJ>"
#   is made with openssl and put there with its private key; NFE_CERT is its serial (the library's `cert` setting);
#   one that Mono sees without its private key (it happens to a fresh key now and then, though certmgr says it imported
#   it) is taken out of the store and a new one made;
# - the e-mail server: Debian's aiosmtpd on 127.0.0.1:SMTP_PORT keeps each message it receives in the Maildir SMTP_DIR
#   (SMTPPID is its process when started here);
# - nfe_registro <exe folder> <NF-e folder>: writes the NF-e settings of company 1 that are missing (the addresses of this
#   machine's stand-ins follow their ports) where Mono keeps the
#   registry key the library reads (HKCU\Software\SMSNFe\<current folder>): folders, environment 2, version 4.00, UF, the
#   tax authority's services on 127.0.0.1:SEFAZ_PORT, the certificate serial, the e-mail server.
NFE_CNPJ=${NFE_CNPJ:-11222333000181}
nfe_serie() {
  for f in ~/.config/.mono/certs/My/*.cer; do
    [ -f "$f" ] && openssl x509 -inform DER -in "$f" -noout -subject 2>/dev/null | grep -q "EMPRESA TESTE:$NFE_CNPJ" &&
      openssl x509 -inform DER -in "$f" -noout -serial | cut -d= -f2 && return
  done
  return 0
}
# True when Mono gives the certificate NFE_CERT its private key; else it is taken out of the store
nfe_chave() {
  csharp 2>/dev/null <<EOF
using System.Security.Cryptography.X509Certificates;
var s = new X509Store("My"); s.Open(OpenFlags.ReadWrite);
foreach (var c in s.Certificates.Find(X509FindType.FindBySerialNumber, "$NFE_CERT", false)) { print(c.HasPrivateKey); if (!c.HasPrivateKey) s.Remove(c); }
EOF
}
NFE_CERT=$(nfe_serie)
for nfe_vez in 1 2 3 4 5; do
  [ -n "$NFE_CERT" ] && [ "$(nfe_chave)" = True ] && break
  T=$(mktemp -d)
  openssl req -x509 -newkey rsa:2048 -nodes -keyout $T/k.pem -out $T/c.pem -days 3650 -set_serial $(( (RANDOM % 120 + 1) * 16777216 + RANDOM * 256 + RANDOM % 256 )) \
    -subj "/C=BR/O=Teste/CN=EMPRESA TESTE:$NFE_CNPJ" 2>/dev/null
  openssl x509 -in $T/c.pem -outform DER -out $T/c.cer
  # certmgr reads a PKCS#12 file made with the older ciphers
  openssl pkcs12 -export -inkey $T/k.pem -in $T/c.pem -out $T/c.pfx -passout pass:nfe -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1
  certmgr -importKey -c -p nfe My $T/c.pfx >/dev/null && certmgr -add -c My $T/c.cer >/dev/null
  rm -rf $T
  NFE_CERT=$(nfe_serie)
done
export NFE_CNPJ NFE_CERT
SMTP_PORT=${SMTP_PORT:-$(python3 -c 'import socket;s=socket.socket();s.bind(("127.0.0.1",0));print(s.getsockname()[1])')}
SMTP_DIR=${SMTP_DIR:-$(mktemp -d)}
mkdir -p "$SMTP_DIR"/tmp "$SMTP_DIR"/new "$SMTP_DIR"/cur
if ! (echo > /dev/tcp/127.0.0.1/$SMTP_PORT) 2>/dev/null; then
  /usr/bin/python3 -m aiosmtpd -n -l 127.0.0.1:$SMTP_PORT -c aiosmtpd.handlers.Mailbox "$SMTP_DIR" > /dev/null 2>&1 &
  SMTPPID=$!
  for i in $(seq 50); do (echo > /dev/tcp/127.0.0.1/$SMTP_PORT) 2>/dev/null && break; sleep 0.1; done
fi
export SMTP_PORT SMTP_DIR
nfe_registro() {
  local D=~/.mono/registry/CurrentUser/software/smsnfe/$(echo "${1#/}" | tr 'A-Z' 'a-z') U=http://127.0.0.1:${SEFAZ_PORT:-14350}
  mkdir -p "$D"
  /usr/bin/python3 - "$D/values.xml" "Path=$2" "PathPDF=$2/PDF" TipAmb=2 Versao=4.00 UF=SP "cert=$NFE_CERT" \
    NfeRecepcao=$U/NFeAutorizacao4 NfeRetRecepcao=$U/NFeRetAutorizacao4 NfeConsulta=$U/NFeConsultaProtocolo4 \
    NfeInutilizacao=$U/NFeInutilizacao4 RecepcaoEvento=$U/NFeRecepcaoEvento4 SMTP_SERVER=127.0.0.1 SMTP_PORT=$SMTP_PORT \
    RecepcaoEvento_AN=$U/NFeRecepcaoEvento4 RecepcaoEvento_AN_Hom=$U/NFeRecepcaoEvento4 NFeDistribuicaoDFe=$U/NFeDistribuicaoDFe \
    NFCeRecepcao=$U/NFeAutorizacao4 NFCeRetRecepcao=$U/NFeRetAutorizacao4 NFCeRecepcaoEvento=$U/NFeRecepcaoEvento4 NFCeInutilizacao=$U/NFeInutilizacao4 \
    SMTP_LOGIN=nfe SMTP_SENHA=nfe EMAIL_FROM=nfe@empresa.teste <<'EOF'
import os, sys, xml.etree.ElementTree as ET
f = sys.argv[1]
r = ET.parse(f).getroot() if os.path.exists(f) else ET.Element("values")
tem = {v.get("name"): v for v in r}
val = lambda n: (tem[n].text or "") if n in tem else ""
for a in sys.argv[2:]:
    n, v = a.split("=", 1)
    # missing, or pointing at a stand-in of this machine on another port
    if val(n) == "" or "127.0.0.1:" in val(n) or (n == "SMTP_PORT" and val("SMTP_SERVER") == "127.0.0.1"):
        e = tem[n] if n in tem else ET.SubElement(r, "value", name=n, type="string")
        e.text = v
ET.ElementTree(r).write(f)
EOF
}
