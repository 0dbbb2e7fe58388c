// Menu tree that CtlTree's script calls (alai_imagelist, alai_tree): each node a line, a node with a URL a link to its page
function alai_imagelist() { this.path = ''; this.type = 'gif'; this.add = function () {}; }
function alai_tree(icons, indent, container) {
  var tree = this;
  this.nodes = {};
  this.root = { div: container, level: -1 };
  this.add = function (father, where, caption, key, img, exe, url) {
    var div = document.createElement('div'), item = document.createElement(url ? 'a' : 'span');
    div.style.paddingLeft = (father.level < 0 ? 0 : indent) + 'px';
    item.appendChild(document.createTextNode(caption));
    if (url) item.href = url;
    div.appendChild(item);
    father.div.appendChild(div);
    return tree.nodes[key] = { div: div, level: father.level + 1 };
  };
  this.expandAll = function () {};
}
