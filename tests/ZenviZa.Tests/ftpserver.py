#!/usr/bin/env python3
"""Local FTP server for the ZenviZa tests (Debian package python3-pyftpdlib).

Usage: ftpserver.py ROOT USER PASSWORD
Serves ROOT on 127.0.0.1 on a free port, prints that port on the first line of stdout, and
stops when stdin is closed. FtpWebRequest sends SIZE while the session is still in TYPE A;
pyftpdlib refuses SIZE in ASCII mode, so this handler answers it as in binary mode.
"""
import logging
import os
import sys
import threading

from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer


class Handler(FTPHandler):
    def ftp_SIZE(self, path):
        current_type = self._current_type
        self._current_type = 'i'
        try:
            return FTPHandler.ftp_SIZE(self, path)
        finally:
            self._current_type = current_type


def main():
    root, user, password = sys.argv[1:4]
    logging.basicConfig(level=logging.WARNING)
    authorizer = DummyAuthorizer()
    authorizer.add_user(user, password, root, perm='elradfmwMT')
    Handler.authorizer = authorizer
    server = FTPServer(('127.0.0.1', 0), Handler)
    print(server.address[1], flush=True)
    threading.Thread(target=lambda: (sys.stdin.read(), os._exit(0)), daemon=True).start()
    server.serve_forever()


if __name__ == '__main__':
    main()
