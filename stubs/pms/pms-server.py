#!/usr/bin/env python3
# Replacement for the product catalogue servers the program asks while a good is edited, which
# can't be had here: the club look-up (POST <ClubTelbebexUrl>/ReadItemEP with the DES-encrypted
# fields "1|version|barcode|LANG", answered with a SingleGoodModel) and the SOAP service
# ProductMetadataSharingService (AddItem, UpdateItem, GetItems, GetAllItems, GetItemBarcodes,
# GetSingleItem). Both answer from one catalogue: the items AddItem was sent, kept in a JSON file.
# Usage: pms-server.py PORT CATALOGUE_FILE
import base64, json, os, sys, threading
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from xml.etree import ElementTree as ET
from xml.sax.saxutils import escape
from cryptography.hazmat.primitives import padding
from cryptography.hazmat.primitives.ciphers import Cipher, algorithms, modes

KEY, IV = b"ENCRYPTI", bytes([0x12, 0x34, 0x56, 0x78, 0x90, 0xAB, 0xCD, 0xEF])
SOAP = "http://schemas.xmlsoap.org/soap/envelope/"
TEMPURI = "http://tempuri.org/"
DC = "http://schemas.datacontract.org/2004/07/ProductMetadataSharingProject"
XSI = "http://www.w3.org/2001/XMLSchema-instance"
FIELDS = ("Barcode", "Image", "IsModeratorItem", "Measure", "Name", "Rating")
lock = threading.Lock()
path = sys.argv[2]
items = json.load(open(path)) if os.path.exists(path) else []


def save():
    with open(path, "w") as f:
        json.dump(items, f)


def decrypt(text):
    # DES in CBC with PKCS7 padding: single DES is triple DES with the one key three times.
    d = Cipher(algorithms.TripleDES(KEY * 3), modes.CBC(IV)).decryptor()
    u = padding.PKCS7(64).unpadder()
    return (u.update(d.update(base64.b64decode(text)) + d.finalize()) + u.finalize()).decode("utf-8")


def find(barcode=None, language=None, name=None, after=None):
    found = []
    for it in items:
        if language and it["Language"].upper() != language.upper(): continue
        if barcode is not None and it["Barcode"] != barcode: continue
        if name is not None and name.lower() not in (it["Name"] or "").lower(): continue
        if after is not None and it["ID"] <= after: continue
        found.append(it)
    return found


def text(el, name, ns=TEMPURI):
    child = el.find("{%s}%s" % (ns, name))
    if child is None or child.get("{%s}nil" % XSI) == "true": return None
    return child.text or ""


def item_xml(it, tag, images, attrs=""):
    parts = []
    for f in FIELDS[:1] + ("ID",) + FIELDS[1:]:
        v = it.get(f)
        if f == "Image" and not images: v = None
        if v is None: parts.append('<a:%s i:nil="true"/>' % f)
        elif isinstance(v, bool): parts.append('<a:%s>%s</a:%s>' % (f, str(v).lower(), f))
        else: parts.append('<a:%s>%s</a:%s>' % (f, escape(str(v)), f))
    return '<%s%s>%s</%s>' % (tag, attrs, "".join(parts), tag)


def result(op, found, single=False, images=False):
    attrs = ' xmlns:a="%s" xmlns:i="%s"' % (DC, XSI)
    if single:
        body = (item_xml(found[0], op + "Result", images, attrs) if found
                else '<%sResult i:nil="true"%s/>' % (op, attrs))
    else:
        body = '<%sResult%s>%s</%sResult>' % (op, attrs, "".join(item_xml(it, "a:ItemMetaData", images) for it in found), op)
    return '<%sResponse xmlns="%s">%s</%sResponse>' % (op, TEMPURI, body, op)


def soap(body):
    call = ET.fromstring(body).find("{%s}Body" % SOAP)[0]
    op = call.tag.split("}")[1]
    lang = text(call, "languageCode")
    images = text(call, "bLoadImages") == "true"
    with lock:
        if op == "AddItem":
            el = call.find("{%s}item" % TEMPURI)
            it = {f: text(el, f, DC) for f in FIELDS}
            it["Rating"] = int(it["Rating"] or 0)
            it["IsModeratorItem"] = it["IsModeratorItem"] == "true"
            it.update(ID=max([i["ID"] for i in items] + [0]) + 1, Language=lang or "",
                      User=text(call, "userNumber"), ProductID=text(call, "productID"), Database=text(call, "dbGUID"))
            items.append(it)
            save()
            return '<AddItemResponse xmlns="%s"/>' % TEMPURI
        if op == "UpdateItem":
            for it in items:
                if str(it["ID"]) == text(call, "id"):
                    it["Name"] = text(call, "name")
                    if text(call, "image") is not None: it["Image"] = text(call, "image")
            save()
            return '<UpdateItemResponse xmlns="%s"/>' % TEMPURI
        if op == "GetSingleItem":
            return result(op, find(text(call, "barcode"), lang), True, images)
        if op == "GetItems":
            return result(op, find(text(call, "barcode"), lang), False, images)
        if op == "GetAllItems":
            return result(op, find(language=lang, after=int(text(call, "idCounter") or 0)))
        if op == "GetItemBarcodes":
            return result(op, find(language=lang, name=text(call, "name") or ""))
    raise ValueError("unknown operation " + op)


class Handler(BaseHTTPRequestHandler):
    def do_POST(self):
        body = self.rfile.read(int(self.headers.get("Content-Length", 0))).decode("utf-8")
        try:
            if self.path.endswith("/ReadItemEP"):
                fields = decrypt(body).split("|")
                with lock:
                    found = find(fields[2], fields[3]) or find(fields[2])
                if not found:
                    return self.answer(404, "text/plain", "")
                self.answer(200, "application/xml", '<?xml version="1.0" encoding="utf-8"?><SingleGoodModel><Name>%s</Name><Barcode>%s</Barcode></SingleGoodModel>'
                            % (escape(found[0]["Name"] or ""), escape(found[0]["Barcode"] or "")))
            else:
                self.answer(200, "text/xml; charset=utf-8", '<s:Envelope xmlns:s="%s"><s:Body>%s</s:Body></s:Envelope>' % (SOAP, soap(body)))
        except Exception as ex:
            self.answer(500, "text/xml; charset=utf-8", '<s:Envelope xmlns:s="%s"><s:Body><s:Fault><faultcode>s:Client</faultcode><faultstring>%s</faultstring></s:Fault></s:Body></s:Envelope>' % (SOAP, escape(str(ex))))

    def answer(self, status, kind, content):
        data = content.encode("utf-8")
        self.send_response(status)
        self.send_header("Content-Type", kind)
        self.send_header("Content-Length", str(len(data)))
        self.end_headers()
        self.wfile.write(data)


ThreadingHTTPServer(("127.0.0.1", int(sys.argv[1])), Handler).serve_forever()
