#!/usr/bin/python3
# Small replacement for the smart printer's HTTP endpoint (a receipt printer on the network), which
# can't be had here. GET /test answers that the printer is there; POST /PostMessage takes a receipt
# as XML, prints it by keeping it as a file in the receipt folder, and answers the printer's result
# (<ReceiptResult><Error>...</Error><Total>...</Total><Lines>...</Lines></ReceiptResult>, as a JSON
# string): an error for what it can't print (not a receipt, or a receipt without items), else the
# total of its items (price times quantity) and their count.
#   smartprinter-server.py [port] [receipt-folder]
import sys, os, re, json, time
import xml.etree.ElementTree as ET
from xml.sax.saxutils import escape
from http.server import ThreadingHTTPServer, BaseHTTPRequestHandler

port = int(sys.argv[1]) if len(sys.argv) > 1 else 8000
folder = sys.argv[2] if len(sys.argv) > 2 else '/tmp/telbebex-smartprinter'

def check(text):
    try:
        root = ET.fromstring(re.sub(r'^\s*<\?xml[^>]*\?>', '', text))
    except ET.ParseError as e:
        return 'Not XML: %s' % e, []
    if root.tag != 'Receipt' or root.find('Items') is None:
        return 'Not a receipt', []
    if len(root.find('Items')) == 0:
        return 'The receipt has no items', []
    return '', list(root.find('Items'))

class Printer(BaseHTTPRequestHandler):
    def answer(self, code, text, kind='text/plain'):
        data = text.encode('utf-8')
        self.send_response(code)
        self.send_header('Content-Type', kind)
        self.send_header('Content-Length', str(len(data)))
        self.end_headers()
        self.wfile.write(data)

    def do_GET(self):
        if self.path.rstrip('/') != '/test':
            return self.answer(404, 'Not found')
        self.answer(200, 'OK')

    def do_POST(self):
        if self.path.rstrip('/') != '/PostMessage':
            return self.answer(404, 'Not found')
        text = self.rfile.read(int(self.headers.get('Content-Length', 0))).decode('utf-8-sig')
        error, items = check(text)
        total = sum(float(i.findtext('Price', '0')) * float(i.findtext('Quantity', '0')) for i in items)
        if not error:
            os.makedirs(folder, exist_ok=True)
            with open(os.path.join(folder, '%d.xml' % time.time_ns()), 'w', encoding='utf-8') as f:
                f.write(text)
        result = '<ReceiptResult><Error>%s</Error><Total>%.2f</Total><Lines>%d</Lines></ReceiptResult>' % (escape(error), total, len(items))
        self.answer(200, json.dumps(result).replace('/', '\\/'), 'application/json')

    def log_message(self, format, *args):
        sys.stderr.write('%s %s\n' % (self.address_string(), format % args))

ThreadingHTTPServer(('127.0.0.1', port), Printer).serve_forever()
