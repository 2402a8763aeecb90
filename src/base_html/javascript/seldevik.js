// Shows the plan of seldevik/seldevik.xml as the editor draws it (FormP, CBlocs.Paint, Cbloc.Paint).

// sauvegardePlan writes numbers in the user's culture, so "478,5" stands for 478.5.
function nombre(s) {
  var v = parseFloat(String(s || "0").replace(",", "."));
  return isNaN(v) ? 0 : v;
}

// The saved file is indented, so an empty text or script holds white space only.
function champ(el, nom) {
  var n = el.getElementsByTagName(nom)[0];
  return n ? n.textContent.trim() : "";
}

// The ARGB colour is a signed integer, so white is -1.
function couleur(argb) {
  var v = parseInt(argb, 10) >>> 0;
  return "rgba(" + ((v >>> 16) & 255) + "," + ((v >>> 8) & 255) + "," + (v & 255) + "," + ((v >>> 24) & 255) / 255 + ")";
}

// CBlocs.FormatY: Y rounded half to even, zero-padded to nine characters.
function formatY(y) {
  var r = Math.round(y);
  if (Math.abs(y % 1) === 0.5 && r % 2 !== 0) r -= 1;
  var s = String(r);
  while (s.length < 9) s = "0" + s;
  return s;
}

// CBlocs.Paint's order: backgrounds, pictures from the highest Y down, then pictures below 0
// and banners below 0 from the lowest key up, then banners at 0 or above from the highest Y down.
function ordre(blocs) {
  function trie(liste, descendant) {
    liste.sort(function (a, b) { return a.cle.localeCompare(b.cle); });
    if (descendant) liste.reverse();
    return liste;
  }
  function choix(type, positif) {
    return blocs.filter(function (b) { return b.type === type && (b.y >= 0) === positif; });
  }
  return blocs.filter(function (b) { return b.type === 2; })
    .concat(trie(choix(1, true), true), trie(choix(1, false), false),
            trie(choix(10, false), false), trie(choix(10, true), true));
}

function afficher(xml) {
  var infos = xml.getElementsByTagName("infos")[0];
  var ox = nombre(champ(infos, "originex")), oy = nombre(champ(infos, "originey"));
  var zoom = nombre(champ(infos, "zoom"));
  document.body.style.backgroundColor = couleur(champ(infos, "backgroundcolor"));
  var plans = xml.getElementsByTagName("plan"), blocs = [];
  for (var i = 0; i < plans.length; i++) {
    var p = plans[i];
    var b = { id: champ(p, "id"), type: parseInt(champ(p, "TypeGeo"), 10), x: nombre(champ(p, "x")), y: nombre(champ(p, "y")),
              w: nombre(champ(p, "w")), h: nombre(champ(p, "h")), data: champ(p, "data"), texte: champ(p, "texte"), script: champ(p, "script") };
    b.cle = formatY(b.y) + ";" + b.id;
    blocs.push(b);
  }
  var plan = document.getElementById("plan");
  ordre(blocs).forEach(function (b) {
    var r;
    if (b.type === 10) {
      // A banner keeps its own size and stands above its anchor.
      r = { left: ox + b.x * zoom - b.w / 2, top: oy - b.y * zoom - b.h, width: b.w, height: b.h };
    } else {
      r = { left: ox + (b.x - b.w / 2) * zoom, top: oy - (b.y + b.h / 4 * 3) * zoom, width: b.w * zoom, height: b.h * zoom };
    }
    var img = document.createElement("img");
    img.src = "seldevik/" + b.data;
    poser(img, r);
    plan.appendChild(img);
    var cibles = [img];
    if (b.type === 10) {
      // The text is centred in the banner less its bottom 12 pixels.
      var t = document.createElement("div");
      t.className = "titre";
      t.textContent = b.texte;
      poser(t, { left: r.left, top: r.top, width: r.width, height: r.height - 12 });
      plan.appendChild(t);
      cibles.push(t);
    }
    if (b.script !== "") {
      cibles.forEach(function (c) {
        c.style.cursor = "pointer";
        c.addEventListener("click", function () { new Function(b.script)(); });
      });
    }
  });
}

function poser(el, r) {
  el.style.left = r.left + "px";
  el.style.top = r.top + "px";
  el.style.width = r.width + "px";
  el.style.height = r.height + "px";
}

// Internet Explorer's engine (the Overview window on Windows) reads a local file only through
// MSXML, whose nodes have no textContent, so the text is parsed on both paths.
window.addEventListener("load", function () {
  var req = location.protocol === "file:" && "ActiveXObject" in window ? new ActiveXObject("Microsoft.XMLHTTP") : new XMLHttpRequest();
  req.open("GET", "seldevik/seldevik.xml");
  req.onreadystatechange = function () {
    if (req.readyState === 4) afficher(new DOMParser().parseFromString(req.responseText, "text/xml"));
  };
  req.send();
});
