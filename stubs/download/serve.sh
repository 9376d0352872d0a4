#!/usr/bin/env bash
# Stand-in for the maker's download server, the one that setting FtpSequoia names (by default
# http://127.0.0.1:8026): serves www/ over HTTP on 127.0.0.1:8026 with Python's static file server,
# until it is stopped. www/ holds the data set of each version, UpdateDataForSequoia_<version>.xml, as
# Samarkand.UploadXmlDataForSequoia writes it and DownloadXmlDataForSequoia reads it at the first start
# on a base. Started by start.sh and by the test of that download.
exec /usr/bin/python3 -m http.server 8026 --bind 127.0.0.1 --directory "$(cd "$(dirname "$0")" && pwd)/www" >/dev/null 2>&1
