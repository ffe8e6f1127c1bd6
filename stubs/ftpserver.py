#!/usr/bin/env python3
"""Stand-in for the controller's FTP server (a device that is not here), on Debian's pyftpdlib.

Serves the folder that the FZ-VBSupport.dll stand-in's settings name as DataDir (the controller's
C:\\Data) to anonymous users with write permission, on 127.0.0.1 and the port of Destination.
Usage: ftpserver.py <FZ-VBSupport.ini>
"""
import os
import re
import sys

from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer


class Handler(FTPHandler):
    def ftp_SIZE(self, path):
        # Mono's FtpWebRequest sends no TYPE I before SIZE, which pyftpdlib refuses in ASCII mode.
        mode, self._current_type = self._current_type, 'i'
        try:
            return super().ftp_SIZE(path)
        finally:
            self._current_type = mode


settingsPath = os.path.abspath(sys.argv[1])
settings = dict(line.rstrip('\r\n').split('=', 1) for line in open(settingsPath) if '=' in line)
port = int(re.match(r'[^:\s(]*:(\d+)', settings['Destination']).group(1))
root = os.path.join(os.path.dirname(settingsPath), settings['DataDir'])
os.makedirs(root, exist_ok=True)

authorizer = DummyAuthorizer()
authorizer.add_anonymous(root, perm='elradfmwMT')
Handler.authorizer = authorizer
FTPServer(('127.0.0.1', port), Handler).serve_forever()
