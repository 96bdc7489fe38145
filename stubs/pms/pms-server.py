#!/usr/bin/env python3
# Replacement for the club's product look-up that the program asks while a good is edited, which
# can't be had here: POST <ClubTelbebexUrl>/ReadItemEP with the DES-encrypted fields
# "1|version|barcode|LANG" (Crypto.EncryptText's scheme) is answered with the SingleGoodModel XML
# of the product that the items file holds for that barcode, in that language or else in any, or
# with 404 Not Found when it holds none.
# Usage: pms-server.py PORT ITEMS_FILE   (a line an item: barcode TAB language TAB name)
import base64, sys
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from xml.sax.saxutils import escape
from cryptography.hazmat.primitives import padding
from cryptography.hazmat.primitives.ciphers import Cipher, algorithms, modes

KEY, IV = b"ENCRYPTI", bytes([0x12, 0x34, 0x56, 0x78, 0x90, 0xAB, 0xCD, 0xEF])
items = [line.rstrip("\n").split("\t") for line in open(sys.argv[2], encoding="utf-8") if line.strip()]


def decrypt(text):
    # DES in CBC with PKCS7 padding: single DES is triple DES with the one key three times.
    d = Cipher(algorithms.TripleDES(KEY * 3), modes.CBC(IV)).decryptor()
    u = padding.PKCS7(64).unpadder()
    return (u.update(d.update(base64.b64decode(text)) + d.finalize()) + u.finalize()).decode("utf-8")


class Handler(BaseHTTPRequestHandler):
    def do_POST(self):
        body = self.rfile.read(int(self.headers.get("Content-Length", 0))).decode("utf-8")
        if not self.path.endswith("/ReadItemEP"):
            return self.answer(404, "")
        fields = decrypt(body).split("|")
        found = [i for i in items if i[0] == fields[2]]
        found = [i for i in found if i[1].upper() == fields[3].upper()] or found
        if not found:
            return self.answer(404, "")
        self.answer(200, '<?xml version="1.0" encoding="utf-8"?><SingleGoodModel><Name>%s</Name><Barcode>%s</Barcode></SingleGoodModel>'
                    % (escape(found[0][2]), escape(found[0][0])))

    def answer(self, status, content):
        data = content.encode("utf-8")
        self.send_response(status)
        self.send_header("Content-Type", "application/xml")
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)


ThreadingHTTPServer(("127.0.0.1", int(sys.argv[1])), Handler).serve_forever()
