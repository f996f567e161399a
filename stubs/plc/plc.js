// The PLC stand-in (a device, not rebuilt): an S7 server from npm's node-snap7 on 127.0.0.1 that
// answers the control's ISO-on-TCP connection, setup, read and write requests as a PLC does.
// It holds the I, Q and M areas and the DBs given, 8192 bytes each, prints each read and write
// it serves, and takes lines on its standard input that set bytes: "<area> <first byte> <hex>",
// for example "DB1 2 04D2" or "M 0 01".
// Usage: node plc.js [--port 102] [--db 1,2]
const snap7 = require('node-snap7');
const readline = require('readline');

let port = 102;
let dbs = [];
const args = process.argv.slice(2);
for (let i = 0; i < args.length; i++) {
  if (args[i] === '--port') port = Number(args[++i]);
  else if (args[i] === '--db') dbs = args[++i].split(',').map(Number);
}

const server = new snap7.S7Server();
const areas = { I: [server.srvAreaPE], Q: [server.srvAreaPA], M: [server.srvAreaMK] };
dbs.forEach((n) => { areas['DB' + n] = [server.srvAreaDB, n]; });
for (const area of Object.values(areas)) server.RegisterArea(...area, Buffer.alloc(8192));

server.SetParam(server.LocalPort, port);
server.on('event', (event) => console.log(server.EventText(event)));
server.StartTo('127.0.0.1', (err) => {
  if (err) {
    console.error(server.ErrorText(err));
    process.exit(1);
  }
  console.log(`listening on 127.0.0.1:${port}`);
});

readline.createInterface({ input: process.stdin }).on('line', (line) => {
  const [name, start, hex] = line.trim().split(/\s+/);
  const area = areas[name];
  if (!area || !/^\d+$/.test(start) || !/^([0-9a-fA-F]{2})+$/.test(hex || '')) {
    console.log(`not understood: ${line}`);
    return;
  }
  const memory = server.GetArea(...area);
  Buffer.from(hex, 'hex').copy(memory, Number(start));
  server.SetArea(...area, memory);
  console.log(`set ${name} ${start} ${hex}`);
});
